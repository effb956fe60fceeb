Partial Public Class Airport

    ''' <summary>
    ''' Both tables are keyed by TaxiPoint.Id and hold the node each point was reached from and the
    ''' path used.
    ''' </summary>
    Private m_NodeTo As New Dictionary(Of Integer, TaxiPoint)
    Private m_PathTo As New Dictionary(Of Integer, TaxiPath)
    Private m_Visited As New List(Of TaxiPoint)
    Private m_Unvisited As New List(Of TaxiPoint)
    Private m_AllNodes As List(Of TaxiPoint)
    Private IsInbound As Boolean

    ''' <summary>
    ''' Returns all non-tower ground controllers of airport.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property GroundControllers As List(Of ATCController)
        Get
            ' Loads the airport's nav data on first use.
            If TaxiPoints.Count = 0 Then Init(True)
            If Me.Controllers Is Nothing Then Return New List(Of ATCController)
            Dim r As List(Of ATCController) = (From c In Me.Controllers Where c.IsGroundController Select c).ToList
            ' Fallback when there is no ground controller: controllers named "ATC" first, then
            ' tower controllers.
            If r.Count = 0 Then r = (From c In Me.Controllers Where c.Name = "ATC" Select c).ToList
            If r.Count > 0 Then Return r Else Return (From c In Me.Controllers Where c.IsTowerController Select c).ToList
        End Get
    End Property

    ''' <summary>
    ''' Returns all non-tower clearance/delivery controllers of airport.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ClearanceDeliveryControllers As List(Of ATCController)
        Get
            If TaxiPoints.Count = 0 Then Init(True)
            If Me.Controllers Is Nothing Then Return New List(Of ATCController)
            Dim r As List(Of ATCController) = (From c In Me.Controllers Where c.IsClearanceController Select c).ToList
            If r.Count = 0 Then r = (From c In Me.Controllers Where c.Name = "ATC" Select c).ToList
            Return r
        End Get
    End Property

    ''' <summary>
    ''' Returns list of all airport controllers as text for use in combobox.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property CommFrequencies As List(Of String)
        Get
            If TaxiPoints.Count = 0 Then Init(True)
            If Me.Controllers Is Nothing Then Return New List(Of String)
            Dim r As New List(Of String)
            For Each ctl In Me.Controllers
                r.Add(ctl.Name & " " & ctl.Freq.ToString)
            Next
            Return r
        End Get
    End Property

#Region "Dynamic Routing"
    ' Find shortest route between current position ("From") and target position "To". 
    Public Function FindShortestRoute(StartPt As TaxiPoint,
                                 EndPoint As TaxiPoint) As List(Of TaxiPath)

        ' Always cache the NavData for the Airport before requesting dynamic routing information.
        If TaxiPoints.Count = 0 Then Init(True)

        ' initialize Nodes/Edges/Unvisited. inefficient
        m_PathTo.Clear()
        m_NodeTo.Clear()
        m_Unvisited.Clear()
        m_Visited.Clear()
        m_AllNodes = TaxiPoints.ToList

        ' Stays empty when EndPoint was never reached.
        Dim mRoute As New List(Of TaxiPath)
        Dim path As TaxiPath
        Dim NextPt As TaxiPoint

        ' Scores live on the shared nodes and persist between calls, so each search resets them
        ' first.
        For Each node In m_AllNodes
            node.RoutingScore = Double.PositiveInfinity
        Next
        StartPt.RoutingScore = 0

        ' The start maps to Nothing in both tables, so the walk back from EndPoint ends when it
        ' reaches the start.
        m_PathTo(StartPt.Id) = Nothing
        m_NodeTo(StartPt.Id) = Nothing
        m_Unvisited.Add(StartPt)

        While m_Unvisited.Count > 0
            Dim v As TaxiPoint = nextNode()
            ' Reference equality: the search stops as soon as EndPoint is taken from the queue, so
            ' EndPoint is never relaxed or added to m_Visited.
            If Object.ReferenceEquals(v, EndPoint) Then Exit While
            m_Visited.Add(v)
            relaxNode(v, EndPoint)
        End While

        ' did we determine a paths?
        If Not m_PathTo.ContainsKey(EndPoint.Id) Then Return mRoute

        ' follow the path to the point closest to the start point
        path = m_PathTo(EndPoint.Id)
        NextPt = m_NodeTo(EndPoint.Id)

        While path IsNot Nothing
            If path.Type = TaxiPathType.Taxi Then
                ' The returned paths are rescored here: a taxiway counts sixteen times its length
                ' and a runway once. For example, a 0.5 NM taxiway scores 8 and a 0.5 NM runway
                ' scores 0.5.
                path.Score = 16 * path.LengthNM
            Else
                path.Score = path.LengthNM
            End If
            ' Inserting at the front turns the backward walk into start-to-end order.
            mRoute.Insert(0, path)
            path = m_PathTo(NextPt.Id)
            NextPt = m_NodeTo(NextPt.Id)
        End While

        Return mRoute

    End Function


    ' Look for better path to any neighbors
    Private Sub relax(u As TaxiPoint, vc As TaxiPoint)

        ' *foreach* neighbor v of node u *do*
        Dim neighbors As List(Of TaxiPath)
        If IsInbound Then
            neighbors = (From t In u.TaxiPaths Where t.TaxiPoints(0).Matches(u)).ToList
        Else
            neighbors = (From t In u.TaxiPaths Where t.TaxiPoints(1).Matches(u)).ToList
        End If

        For Each path In neighbors
            If path.TaxiPoints.Count > 1 Then

                ' find the node on the other side of the node
                Dim v = (From p In path.TaxiPoints Order By p.Position.
                         DistanceFromNM(vc.Position) Where Not p.Matches(u) Select p).
                         FirstOrDefault

                If v IsNot Nothing Then
                    If path.Type = TaxiPathType.Taxi Then
                        path.Score = path.LengthNM * 6
                    Else
                        path.Score = path.LengthNM
                    End If
                    If path.Score + u.RoutingScore < v.RoutingScore Then
                        v.RoutingScore = path.Score + u.RoutingScore
                        m_PathTo(v.Id) = path
                        m_NodeTo(v.Id) = u
                        m_Unvisited.Add(v)
                    End If
                Else
                    path.Score = Double.PositiveInfinity
                End If
            Else
                path.Score = Double.PositiveInfinity
            End If
        Next path

    End Sub

    Private Sub relaxNode(u As TaxiPoint, vc As TaxiPoint)

        ' *foreach* neighbor v of node u *do*

        ' Every path of u, either way: a path's points are stored with no order (TaxiPathTaxiPoint).
        Dim neighbors As List(Of TaxiPath) = u.TaxiPaths.ToList

        For Each path In neighbors
            ' Only two-point paths count as edges; any other path scores infinity and is never
            ' followed.
            If path.TaxiPoints.Count = 2 Then
                Dim v As TaxiPoint
                If path.TaxiPoints(0).Matches(u) Then
                    v = path.TaxiPoints(1)
                Else
                    v = path.TaxiPoints(0)
                End If
                If path.Type = TaxiPathType.Taxi Then
                    path.Score = path.LengthNM * 6
                Else
                    path.Score = path.LengthNM
                End If
                ' When v's Position value against the target exceeds u's, the edge costs half
                ' again as much. For example, a 0.2 NM taxiway scores 1.2, which becomes 1.8.
                If v.Position(vc.Position) > u.Position(vc.Position) Then
                    '  the neighbor v is after the node u
                    path.Score *= 1.5
                End If
                If path.Score + u.RoutingScore < v.RoutingScore Then
                    v.RoutingScore = path.Score + u.RoutingScore
                    m_PathTo(v.Id) = path
                    m_NodeTo(v.Id) = u
                    ' A node may be queued more than once, and each copy stays in the list until
                    ' it is popped.
                    m_Unvisited.Add(v)
                End If
            Else
                path.Score = Double.PositiveInfinity
            End If
        Next path

    End Sub

    ' pick node closest to final target
    Private Function nextNode() As TaxiPoint
        ' The lowest RoutingScore wins, and OrderBy keeps list order on ties. The loop condition
        ' guarantees the list is not empty here.
        nextNode = (From node In m_Unvisited Order By node.RoutingScore).First
        m_Unvisited.Remove(nextNode)
    End Function

#End Region

End Class
