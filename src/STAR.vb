''' <summary>
''' Models one segment of an arrival procedure attached to an airport (an enroute transition, common
''' route or runway transition, in plain or RNAV form), holding its legs, and assembles the full
''' arrival path from the segments that share its Name. FullSTARTERP_Legs finds sibling segments in
''' Airport.STARs and stitches their legs into one ordered list. ActiveSTARRoute turns that list
''' into flight plan waypoints through CreateFPRoute and caches them, and TotalDistance then sums
''' the waypoint track distances once and caches that result too. SetActiveSTARRoute rebuilds the
''' route and clears the distance cache, so the two caches stay in step. Most members need Airport
''' to be set, and those that read STARSegmentType.Value also need the segment type to be present.
''' </summary>
Public Class STAR

    Public Property Id As Integer
    Public Property Name As String
    Public Property UserModified As Boolean?
    Public Property STARSegmentType As STARSegmentType?

    Public Property Airport_Id As Integer
    Public Property TransitionName As String 'Runway or waypoint name

    Public Overridable Property Airport As Airport
    ''' <summary>
    ''' Starts as an empty HashSet, which keeps no order, so every member that needs the legs in
    ''' sequence sorts them by Id first.
    ''' </summary>
    Public Overridable Property TERP_Legs As ICollection(Of TERP_Leg) = New HashSet(Of TERP_Leg)

    ''' <summary>
    ''' Excluded from XML serialization, so the colour is not saved or restored with the rest of the
    ''' object.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()>
    Public Property RouteColor As Color

    ''' <summary>
    ''' Caches the built waypoint route; it is filled lazily by ActiveSTARRoute and replaced by
    ''' SetActiveSTARRoute.
    ''' </summary>
    Private _ActiveSTARRoute As List(Of P2A2021.FPWpt)
    ''' <summary>
    ''' These three fields only hold the result of the most recent query; their properties query
    ''' again on every access.
    ''' </summary>
    Private _RunwayTransitionSTARs As List(Of P2A2021.STAR)
    Private _CommonRoutes As List(Of P2A2021.STAR)
    Private _EnrouteTransitions As List(Of P2A2021.STAR)
    ''' <summary>
    ''' Zero means "not yet computed", so a route whose distances really sum to zero is summed again
    ''' on every read.
    ''' </summary>
    Private _TotalDistance As Single

    Public ReadOnly Property ActiveSTARRoute As List(Of P2A2021.FPWpt)
        Get
            ' An empty list counts as unbuilt, so if CreateFPRoute returns no waypoints the route
            ' is rebuilt on every access. The build reads Airport.MagVar.Value, so the airport
            ' must have a magnetic variation.
            If _ActiveSTARRoute Is Nothing OrElse _ActiveSTARRoute.Count = 0 Then
                _ActiveSTARRoute = CreateFPRoute(FullSTARTERP_Legs, False, FPWptOwnerType.STAR, Airport.MagVar.Value)
            End If
            Return _ActiveSTARRoute
        End Get
    End Property

    Public ReadOnly Property RunwayTransitionSTARs As List(Of P2A2021.STAR)
        Get
            ' Reads Airport.STARs afresh each time and keeps the segments with the same Name whose
            ' segment type converts to 3 or 6.
            _RunwayTransitionSTARs = (From a As P2A2021.STAR In Airport.STARs Where a.Name = Name AndAlso {3, 6}.Contains(CInt(a.STARSegmentType.Value))).Select(Function(a) a).ToList
            Return _RunwayTransitionSTARs
        End Get
    End Property
    Public ReadOnly Property CommonRoutes As List(Of P2A2021.STAR)
        Get
            ' Keeps only plain or RNAV common routes with this Name and an empty TransitionName.
            _CommonRoutes = (From a As P2A2021.STAR In Airport.STARs Where a.Name = Name AndAlso {P2A2021.STARSegmentType.RNAVCommonRoute, P2A2021.STARSegmentType.CommonRoute}.Contains(a.STARSegmentType.Value) AndAlso a.TransitionName = "").Select(Function(a) a).ToList
            Return _CommonRoutes
        End Get
    End Property
    Public ReadOnly Property EnrouteTransitions As List(Of P2A2021.STAR)
        Get
            ' Any transition name is accepted here, so every plain or RNAV enroute transition with
            ' this Name is returned.
            _EnrouteTransitions = (From a As P2A2021.STAR In Airport.STARs Where a.Name = Name AndAlso {P2A2021.STARSegmentType.RNAVEnrouteTransition, P2A2021.STARSegmentType.EnrouteTransition}.Contains(a.STARSegmentType.Value)).Select(Function(a) a).ToList
            Return _EnrouteTransitions
        End Get
    End Property

    Public ReadOnly Property TotalDistance As Single
        Get
            ' The route is walked only when the cache is unset; after that the stored sum is
            ' returned until SetActiveSTARRoute clears it.
            If _TotalDistance = 0 Then
                If ActiveSTARRoute Is Nothing OrElse ActiveSTARRoute.Count = 0 Then
                    _ActiveSTARRoute = CreateFPRoute(FullSTARTERP_Legs, False, FPWptOwnerType.STAR, Airport.MagVar.Value)
                End If
                If ActiveSTARRoute IsNot Nothing Then
                    If ActiveSTARRoute.Count > 0 Then
                        ' Starts at 1 because each waypoint's TrackDistance is measured from the
                        ' waypoint before it, so the first waypoint's TrackDistance is not set
                        ' here but still counts in the sum.
                        For iWpt = 1 To ActiveSTARRoute.Count - 1
                            ' A waypoint is updated only when both it and its predecessor have a
                            ' non-empty Position; otherwise its existing TrackDistance is kept.
                            If ActiveSTARRoute(iWpt).Position IsNot Nothing Then
                                If ActiveSTARRoute(iWpt - 1).Position IsNot Nothing Then
                                    If Not ActiveSTARRoute(iWpt).Position.IsEmpty Then
                                        If Not ActiveSTARRoute(iWpt - 1).Position.IsEmpty Then
                                            ActiveSTARRoute(iWpt).TrackDistance = ActiveSTARRoute(iWpt).Position.GetDistanceTo(ActiveSTARRoute(iWpt - 1).Position)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' For waypoints A, B, C with B 10 from A and C 15 from B, the sum is 25
                        ' plus whatever A's TrackDistance already holds.
                        _TotalDistance = ActiveSTARRoute.Sum(Function(a) a.TrackDistance)
                    End If
                End If
            End If
            Return _TotalDistance
        End Get
    End Property
    Public Sub SetActiveSTARRoute(ByVal RwyName As String)
        ' The route is rebuilt from FullSTARTERP_Legs, and the distance is reset to zero so the
        ' next TotalDistance read measures the new route.
        _ActiveSTARRoute = CreateFPRoute(FullSTARTERP_Legs, False, FPWptOwnerType.STAR, Airport.MagVar.Value)
        _TotalDistance = 0
    End Sub
    ''' <summary>
    ''' Excluded from XML serialization like RouteColor.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()>
    Public Property TODDescendToAltitude As Integer
    ''' <summary>
    ''' The leg with the highest Id, which is the end of this segment; Nothing when there are no
    ''' legs.
    ''' </summary>
    Public ReadOnly Property ApproachWaypoint As TERP_Leg
        Get
            If TERP_Legs Is Nothing OrElse TERP_Legs.Count = 0 Then Return Nothing
            Return TERP_Legs.OrderBy(Function(a) a.Id).Last
        End Get
    End Property
    ''' <summary>
    ''' The leg with the lowest Id, which is where this segment starts; Nothing when there are no
    ''' legs.
    ''' </summary>
    Public ReadOnly Property TransitionWaypoint As TERP_Leg
        Get
            If TERP_Legs Is Nothing OrElse TERP_Legs.Count = 0 Then Return Nothing
            Return TERP_Legs.OrderBy(Function(a) a.Id).First
        End Get
    End Property
    Public ReadOnly Property TransitionWptName As String
        Get
            If TransitionWaypoint IsNot Nothing Then Return TransitionWaypoint.Identifier
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Joins the first leg's identifier, Name and TransitionName with dots; for example a first leg
    ''' "ABC", Name "XYZ1" and TransitionName "RW27" give "ABC.XYZ1.RW27". With no legs the result
    ''' starts with a dot.
    ''' </summary>
    Public ReadOnly Property FullName As String
        Get
            Return TransitionWptName & "." & Name & "." & TransitionName
        End Get
    End Property
    ''' <summary>
    ''' Puts a hyphen before the first digit of Name that Val reads as above zero. "XYZ1" gives
    ''' "XYZ-1" and "A05" gives "A0-5", because Val("0") is 0 and a zero never counts as the start.
    ''' A name with no such digit is returned unchanged.
    ''' </summary>
    Public ReadOnly Property SpokenName As String
        Get
            Dim iBeginOfNr As Integer = -1
            For i = 0 To Name.Length - 1
                If Val(Name(i)) > 0 Then
                    iBeginOfNr = i
                    Exit For
                End If
            Next
            If iBeginOfNr > -1 Then
                Return Name.Substring(0, iBeginOfNr) & "-" & Name.Substring(iBeginOfNr)
            Else
                Return Name
            End If
        End Get
    End Property
    Public ReadOnly Property RunwayName() As String
        Get
            ' Only runway transitions and common routes, plain or RNAV, carry a runway in
            ' TransitionName; every other type returns an empty string.
            If {P2A2021.STARSegmentType.RunwayTransition, P2A2021.STARSegmentType.RNAVRunwayTransition, P2A2021.STARSegmentType.CommonRoute, P2A2021.STARSegmentType.RNAVCommonRoute}.Contains(STARSegmentType.Value) Then
                Return TransitionName
            End If
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Builds a new list on every read. It starts with this segment's legs sorted by Id and then,
    ''' depending on the type, appends the first same-named common route and the first same-named
    ''' runway transition of the matching plain or RNAV kind. Any other segment type gives an empty
    ''' list.
    ''' </summary>
    Public ReadOnly Property FullSTARTERP_Legs As List(Of TERP_Leg)
        Get
            Dim tmpFullTERP_Legs As New List(Of TERP_Leg)
            With Airport
                Select Case STARSegmentType
                    Case P2A2021.STARSegmentType.RunwayTransition
                        Dim lTERPLegs = TERP_Legs.ToArray.OrderBy(Function(a) a.Id)
                        ' The list is always empty at this point, so these runway transition
                        ' branches return only this segment's own sorted legs.
                        If tmpFullTERP_Legs.Count > 0 Then
                            If tmpFullTERP_Legs.Last.Identifier = lTERPLegs.First.Identifier Then
                                tmpFullTERP_Legs.Remove(tmpFullTERP_Legs.Last)
                            End If
                        End If
                        tmpFullTERP_Legs.AddRange(lTERPLegs)
                    Case P2A2021.STARSegmentType.RNAVRunwayTransition
                        Dim lTERPLegs = TERP_Legs.ToArray.OrderBy(Function(a) a.Id)
                        If tmpFullTERP_Legs.Count > 0 Then
                            If tmpFullTERP_Legs.Last.Identifier = lTERPLegs.First.Identifier Then
                                tmpFullTERP_Legs.Remove(tmpFullTERP_Legs.Last)
                            End If
                        End If
                        tmpFullTERP_Legs.AddRange(lTERPLegs)
                    Case P2A2021.STARSegmentType.EnrouteTransition
                        tmpFullTERP_Legs.AddRange(TERP_Legs.ToArray.OrderBy(Function(a) a.Id))
                        ' Plain enroute transitions link only to plain common routes and runway
                        ' transitions, and the RNAV branch below links only to RNAV ones.
                        Dim lstAirway As STAR = (From a As STAR In .STARs Where a.Name = Name AndAlso a.STARSegmentType = P2A2021.STARSegmentType.CommonRoute).Select(Function(a) a).FirstOrDefault
                        If lstAirway IsNot Nothing Then
                            Dim lTERPLegs As IOrderedEnumerable(Of TERP_Leg) = lstAirway.TERP_Legs.ToArray.OrderBy(Function(a) a.Id)
                            ' When a segment ends at the same fix where the next one begins, the
                            ' earlier copy is dropped so the fix appears once. For example, legs
                            ' X, Y, Z followed by Z, W give X, Y, Z, W.
                            If tmpFullTERP_Legs.Count > 0 Then
                                If tmpFullTERP_Legs.Last.Identifier = lTERPLegs.First.Identifier Then
                                    tmpFullTERP_Legs.Remove(tmpFullTERP_Legs.Last)
                                End If
                            End If
                            tmpFullTERP_Legs.AddRange(lTERPLegs)
                        End If

                        ' When no common route exists, the runway transition is joined straight
                        ' onto the enroute legs, with the same check for a shared fix.
                        Dim lstRwyTransitionAirway As STAR = (From a As STAR In .STARs Where a.Name = Name AndAlso a.STARSegmentType = P2A2021.STARSegmentType.RunwayTransition).Select(Function(a) a).FirstOrDefault
                        If lstRwyTransitionAirway IsNot Nothing Then
                            Dim lTERPLegs As IOrderedEnumerable(Of TERP_Leg) = lstRwyTransitionAirway.TERP_Legs.ToArray.OrderBy(Function(a) a.Id)
                            If tmpFullTERP_Legs.Count > 0 Then
                                If tmpFullTERP_Legs.Last.Identifier = lTERPLegs.First.Identifier Then
                                    tmpFullTERP_Legs.Remove(tmpFullTERP_Legs.Last)
                                End If
                            End If
                            tmpFullTERP_Legs.AddRange(lTERPLegs)
                        End If
                    Case P2A2021.STARSegmentType.RNAVEnrouteTransition
                        tmpFullTERP_Legs.AddRange(TERP_Legs.ToArray.OrderBy(Function(a) a.Id))
                        Dim lstAirway As STAR = (From a As STAR In .STARs Where a.Name = Name AndAlso a.STARSegmentType = P2A2021.STARSegmentType.RNAVCommonRoute).Select(Function(a) a).FirstOrDefault
                        If lstAirway IsNot Nothing Then
                            Dim lTERPLegs As IOrderedEnumerable(Of TERP_Leg) = lstAirway.TERP_Legs.ToArray.OrderBy(Function(a) a.Id)
                            If tmpFullTERP_Legs.Count > 0 Then
                                If tmpFullTERP_Legs.Last.Identifier = lTERPLegs.First.Identifier Then
                                    tmpFullTERP_Legs.Remove(tmpFullTERP_Legs.Last)
                                End If
                            End If
                            tmpFullTERP_Legs.AddRange(lTERPLegs)
                        End If

                        Dim lstRwyTransitionAirway As STAR = (From a As STAR In .STARs Where a.Name = Name AndAlso a.STARSegmentType = P2A2021.STARSegmentType.RNAVRunwayTransition).Select(Function(a) a).FirstOrDefault
                        If lstRwyTransitionAirway IsNot Nothing Then
                            Dim lTERPLegs As IOrderedEnumerable(Of TERP_Leg) = lstRwyTransitionAirway.TERP_Legs.ToArray.OrderBy(Function(a) a.Id)
                            If tmpFullTERP_Legs.Count > 0 Then
                                If tmpFullTERP_Legs.Last.Identifier = lTERPLegs.First.Identifier Then
                                    tmpFullTERP_Legs.Remove(tmpFullTERP_Legs.Last)
                                End If
                            End If
                            tmpFullTERP_Legs.AddRange(lTERPLegs)
                        End If
                    Case P2A2021.STARSegmentType.CommonRoute
                        ' The list is still empty here, so the shared-fix check only matters when
                        ' the runway transition is appended below.
                        Dim lTERPLegs = TERP_Legs.ToArray.OrderBy(Function(a) a.Id)
                        If tmpFullTERP_Legs.Count > 0 Then
                            If tmpFullTERP_Legs.Last.Identifier = lTERPLegs.First.Identifier Then
                                tmpFullTERP_Legs.Remove(tmpFullTERP_Legs.Last)
                            End If
                        End If
                        tmpFullTERP_Legs.AddRange(lTERPLegs)
                        ' Takes the first plain runway transition with this Name. Which runway
                        ' that is depends on the order of Airport.STARs, not on any runway chosen
                        ' elsewhere.
                        Dim lstAirway As STAR = (From a As STAR In .STARs Where a.Name = Name AndAlso a.STARSegmentType = P2A2021.STARSegmentType.RunwayTransition).Select(Function(a) a).FirstOrDefault
                        If lstAirway IsNot Nothing Then
                            Dim lRwyTERPLegs As IOrderedEnumerable(Of TERP_Leg) = lstAirway.TERP_Legs.ToArray.OrderBy(Function(a) a.Id)
                            If tmpFullTERP_Legs.Count > 0 Then
                                If tmpFullTERP_Legs.Last.Identifier = lRwyTERPLegs.First.Identifier Then
                                    tmpFullTERP_Legs.Remove(tmpFullTERP_Legs.Last)
                                End If
                            End If
                            tmpFullTERP_Legs.AddRange(lRwyTERPLegs)
                        End If
                    Case P2A2021.STARSegmentType.RNAVCommonRoute
                        Dim lTERPLegs = TERP_Legs.ToArray.OrderBy(Function(a) a.Id)
                        If tmpFullTERP_Legs.Count > 0 Then
                            If tmpFullTERP_Legs.Last.Identifier = lTERPLegs.First.Identifier Then
                                tmpFullTERP_Legs.Remove(tmpFullTERP_Legs.Last)
                            End If
                        End If
                        tmpFullTERP_Legs.AddRange(lTERPLegs)
                        ' The RNAV common route is joined only to an RNAV runway transition, again
                        ' the first one found in Airport.STARs.
                        Dim lstAirway As STAR = (From a As STAR In .STARs Where a.Name = Name AndAlso a.STARSegmentType = P2A2021.STARSegmentType.RNAVRunwayTransition).Select(Function(a) a).FirstOrDefault
                        If lstAirway IsNot Nothing Then
                            Dim lRwyTERPLegs As IOrderedEnumerable(Of TERP_Leg) = lstAirway.TERP_Legs.ToArray.OrderBy(Function(a) a.Id)
                            If tmpFullTERP_Legs.Count > 0 Then
                                If tmpFullTERP_Legs.Last.Identifier = lRwyTERPLegs.First.Identifier Then
                                    tmpFullTERP_Legs.Remove(tmpFullTERP_Legs.Last)
                                End If
                            End If
                            tmpFullTERP_Legs.AddRange(lRwyTERPLegs)
                        End If
                End Select
            End With
            ' The caller gets a fresh list each time, so changes to it do not affect the legs
            ' stored on this or the sibling segments.
            Return tmpFullTERP_Legs
        End Get
    End Property


End Class
