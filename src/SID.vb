''' <summary>
''' Models one segment of a named procedure at an airport (enroute transition, common route or
''' runway transition, each conventional or RNAV) and joins it with its sibling segments of the same
''' Name. The default indexer pulls those siblings from Airport.SIDs to build the full ordered leg
''' list. ActiveSIDRoute turns that list into flight-plan waypoints once, and TotalDistance measures
''' them and writes per-waypoint distances back. SetCruiseAltitude writes altitudes into the same
''' legs and remembers the last cruise value per instance, so a later call can replace it. Several
''' properties cache their first result in private fields and never refresh it, so Airport and its
''' SIDs must be loaded before these are first read.
''' </summary>
Public Class SID

    Public Property [Id] As Integer
    Public Property Name As String
    Public Property UserModified As Nullable(Of Boolean)
    Public Property SIDSegmentType As Nullable(Of SIDSegmentType)
    Public Property Airport_Id As Integer
    Public Property TransitionName As String


    Public Overridable Property Airport As Airport
    ''' <summary>
    ''' Starts as an empty set, so a new instance never holds Nothing here. A HashSet keeps no
    ''' order: TransitionWaypoint sorts by Id, while the default indexer uses the collection's
    ''' enumeration order as is.
    ''' </summary>
    Public Overridable Property TERP_Legs As ICollection(Of TERP_Leg) = New HashSet(Of TERP_Leg)


    Private _RouteColor As Color

    ''' <summary>
    ''' Excluded from XML serialization, so the color is never written out or read back with the
    ''' rest of the segment.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()>
    Public Property RouteColor As Color
        Get
            Return _RouteColor
        End Get
        Set(value As Color)
            _RouteColor = value
        End Set
    End Property

    Private _ActiveSIDRoute As List(Of FPWpt)
    ''' <summary>
    ''' Built on first read from the full leg list for this segment's RunwayName, passing
    ''' Airport.MagVar. It is rebuilt only while the cached list is Nothing or empty, so later edits
    ''' to the legs or to Airport.SIDs do not trigger a rebuild.
    ''' </summary>
    Public ReadOnly Property ActiveSIDRoute As List(Of FPWpt)
        Get

            If _ActiveSIDRoute Is Nothing OrElse _ActiveSIDRoute.Count = 0 Then
                _ActiveSIDRoute = CreateFPRoute(Me(RunwayName), False, FPWptOwnerType.SID, Me.Airport.MagVar)
            End If

            Return _ActiveSIDRoute
        End Get
    End Property

    ''' <summary>
    ''' The leg with the highest Id, found by sorting rather than by collection order; Nothing when
    ''' the segment has no legs.
    ''' </summary>
    Public ReadOnly Property TransitionWaypoint As TERP_Leg
        Get
            If TERP_Legs Is Nothing OrElse TERP_Legs.Count = 0 Then
                Return Nothing
            Else
                Return (From item In TERP_Legs Order By item.Id).Last
            End If
        End Get
    End Property
    Private cCommonRoutes As List(Of SID)
    ''' <summary>
    ''' Cached on first read: sibling segments with the same Name, a common-route type of either
    ''' family, and a TransitionName equal to this segment's RunwayName or empty. Because RunwayName
    ''' is empty for enroute transitions, those only see common routes without a TransitionName.
    ''' </summary>
    Public ReadOnly Property CommonRoutes As List(Of SID)
        Get
            If cCommonRoutes Is Nothing Then
                cCommonRoutes = (From sp In Airport.SIDs Where sp.Name = Name _
                                 AndAlso (sp.TransitionName = RunwayName OrElse sp.TransitionName = "") _
                                 AndAlso {P2A2021.SIDSegmentType.RNAVCommonRoute, P2A2021.SIDSegmentType.CommonRoute}.Contains(sp.SIDSegmentType)).ToList
            End If

            Return cCommonRoutes
        End Get
    End Property

    Private cEnrouteTransitions As List(Of SID)
    ''' <summary>
    ''' Cached on first read. Unlike the other two lists, it has no TransitionName filter, so it
    ''' returns every enroute transition of the procedure, including this instance when it is one.
    ''' </summary>
    Public ReadOnly Property EnrouteTransitions As List(Of SID)
        Get
            If cEnrouteTransitions Is Nothing Then
                Me.cEnrouteTransitions = (From sp In Airport.SIDs Where sp.Name = Name _
                                          AndAlso {P2A2021.SIDSegmentType.RNAVEnrouteTransition, P2A2021.SIDSegmentType.EnrouteTransition}.Contains(sp.SIDSegmentType)).ToList
            End If

            Return cEnrouteTransitions

        End Get
    End Property
    Private cRunwayTransitions
    ''' <summary>
    ''' Cached on first read: runway-transition segments of either family with the same Name whose
    ''' TransitionName equals RunwayName or is empty.
    ''' </summary>
    Public ReadOnly Property RunwayTransitions As List(Of SID)
        Get
            If cRunwayTransitions Is Nothing Then
                cRunwayTransitions = (From sp In Airport.SIDs Where sp.Name = Name _
                                     AndAlso {RunwayName, "", ""}.Contains(sp.TransitionName) _
                                     AndAlso {P2A2021.SIDSegmentType.RNAVRunwayTransition, P2A2021.SIDSegmentType.RunwayTransition}.Contains(sp.SIDSegmentType)).ToList
            End If

            Return cRunwayTransitions
        End Get
    End Property

    ''' <summary>
    ''' Zero means not yet computed, so a route whose distances add up to zero is recomputed on
    ''' every read.
    ''' </summary>
    Private cTotalDistance As Single

    Public ReadOnly Property TotalDistance As Single
        Get
            If cTotalDistance = 0 Then
                If ActiveSIDRoute IsNot Nothing AndAlso ActiveSIDRoute.Count > 0 Then
                    ' Each waypoint from the second on gets its TrackDistance set to the distance
                    ' from its predecessor, but only when both positions exist and are not empty.
                    ' Pairs that fail keep their old value, and the first waypoint is never
                    ' updated here, yet all of them are summed.
                    For idx As Integer = 1 To ActiveSIDRoute.Count - 1
                        If ActiveSIDRoute(idx).Position IsNot Nothing AndAlso ActiveSIDRoute(idx - 1).Position IsNot Nothing Then
                            If Not ActiveSIDRoute(idx).Position.IsEmpty AndAlso Not ActiveSIDRoute(idx - 1).Position.IsEmpty Then
                                ActiveSIDRoute(idx).TrackDistance = (ActiveSIDRoute(idx).Position.GetDistanceFrom(ActiveSIDRoute(idx - 1).Position))
                            End If
                        End If
                    Next
                    ' Example: for waypoints A, B, C with GetDistanceFrom giving 5 for A–B and 7
                    ' for B–C, B gets 5, C gets 7, and the total is 12 plus whatever
                    ' A.TrackDistance already held.
                    cTotalDistance = ActiveSIDRoute.Sum(Function(a) a.TrackDistance)
                End If
            End If

            Return cTotalDistance
        End Get
    End Property

    ''' <summary>
    ''' Identifier of the highest-Id leg, or an empty string when the segment has no legs, so
    ''' callers need no Nothing check.
    ''' </summary>
    Public ReadOnly Property TransitionWptName As String

        Get
            If TransitionWaypoint IsNot Nothing Then
                Return TransitionWaypoint.Identifier
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Cruise altitude applied by this instance's last SetCruiseAltitude call. Legs still holding
    ''' it are treated as cruise-filled and moved to the new value on the next call; the initial 0
    ''' is already handled by the zero check.
    ''' </summary>
    Private PreviousCruiseAlt As Integer = 0
    ''' <summary>
    ''' Walks the full leg list from the last leg to the first. A leg with altitude 0 takes tmpAlt,
    ''' which is the cruise altitude until a constraint is met and that constraint afterwards. A leg
    ''' holding the previous cruise altitude gets the new one. Any other value is a constraint that
    ''' earlier legs inherit. The writes land on the TERP_Leg objects themselves, so the sibling
    ''' segments they come from see the change.
    ''' </summary>
    Public Sub SetCruiseAltitude(CruiseAlt As Integer, RwyName As String)

        Dim tmpAlt As Integer = CruiseAlt

        With Me(RwyName)
            ' Example: altitudes [0, 5000, 0, 0], cruise 30000, previous 0. Indexes 3 and 2 become
            ' 30000, index 1 sets tmpAlt to 5000, and index 0 becomes 5000. A second call with
            ' 35000 turns both 30000 legs into 35000 and leaves the 5000 legs alone. A real
            ' constraint equal to the previous cruise value would also be replaced.
            For idx As Integer = .Count - 1 To 0 Step -1
                If .Item(idx).FirstAltitude = 0 Then
                    .Item(idx).FirstAltitude = tmpAlt
                ElseIf .Item(idx).FirstAltitude = PreviousCruiseAlt Then
                    .Item(idx).FirstAltitude = CruiseAlt
                Else
                    tmpAlt = .Item(idx).FirstAltitude
                End If
            Next
        End With

        PreviousCruiseAlt = CruiseAlt

    End Sub

    ''' <summary>
    ''' Only runway transitions and common routes of either family keep a runway in TransitionName;
    ''' enroute transitions report an empty string.
    ''' </summary>
    Public ReadOnly Property RunwayName As String
        Get
            If {P2A2021.SIDSegmentType.RunwayTransition, P2A2021.SIDSegmentType.RNAVRunwayTransition, P2A2021.SIDSegmentType.CommonRoute, P2A2021.SIDSegmentType.RNAVCommonRoute}.Contains(Me.SIDSegmentType) Then
                Return TransitionName
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Assembles the whole procedure as one leg list in a fixed order: enroute transition, then
    ''' common route, then runway transition. Each block comes from this instance or from the first
    ''' sibling in Airport.SIDs with the same Name and the matching type, staying within this
    ''' segment's conventional or RNAV family. Sibling lookups have no runway filter, so with
    ''' several candidates the first in collection order wins.
    ''' </summary>
    Default Public ReadOnly Property FullSIDTERP_Legs(ByVal RwyName As String) As List(Of TERP_Leg)
        Get
            Dim RetList As New List(Of TERP_Leg)
            Dim tmpAP = Airport

            Select Case SIDSegmentType
                Case P2A2021.SIDSegmentType.EnrouteTransition

                    ' An enroute transition starts the list, so its own legs go in first without
                    ' any join check.
                    RetList.AddRange(TERP_Legs.ToArray)
                    Dim ComRoute = (From sp In tmpAP.SIDs Where sp.Name = Name _
                                                 AndAlso sp.SIDSegmentType = P2A2021.SIDSegmentType.CommonRoute).FirstOrDefault
                    If ComRoute IsNot Nothing Then
                        Dim tmpArray = ComRoute.TERP_Legs.ToArray
                        ' Where two blocks meet at the same fix, the current last leg is dropped
                        ' so the fix appears once, keeping the incoming block's copy. For example,
                        ' [ABC, DEF] joined with [DEF, GHI] gives [ABC, DEF, GHI]. The same join
                        ' is repeated at every later seam below.
                        If RetList.Count > 0 Then
                            If RetList.Last.Identifier = tmpArray.First.Identifier Then
                                RetList.Remove(RetList.Last)
                            End If
                        End If
                        RetList.AddRange(tmpArray)
                    End If

                    Dim RunwayTrans = (From sp In tmpAP.SIDs Where sp.Name = Name _
                                         AndAlso sp.SIDSegmentType = P2A2021.SIDSegmentType.RunwayTransition).FirstOrDefault
                    If RunwayTrans IsNot Nothing Then

                        Dim tmpArray = RunwayTrans.TERP_Legs.ToArray

                        If RetList.Count > 0 Then
                            If RetList.Last.Identifier = tmpArray.First.Identifier Then
                                RetList.Remove(RetList.Last)
                            End If
                        End If
                        RetList.AddRange(tmpArray)
                    End If
                ' Same assembly as the conventional enroute case, but only RNAV common routes and
                ' RNAV runway transitions are joined.
                Case P2A2021.SIDSegmentType.RNAVEnrouteTransition

                    RetList.AddRange(TERP_Legs.ToArray)
                    Dim ComRoute = (From sp In tmpAP.SIDs Where sp.Name = Name _
                                                 AndAlso sp.SIDSegmentType = P2A2021.SIDSegmentType.RNAVCommonRoute).FirstOrDefault
                    If ComRoute IsNot Nothing Then
                        Dim tmpArray = ComRoute.TERP_Legs.ToArray
                        If RetList.Count > 0 Then
                            If RetList.Last.Identifier = tmpArray.First.Identifier Then
                                RetList.Remove(RetList.Last)
                            End If
                        End If
                        RetList.AddRange(tmpArray)
                    End If


                    Dim RnavRunwayTrans = (From sp In tmpAP.SIDs Where sp.Name = Name _
                                         AndAlso sp.SIDSegmentType = P2A2021.SIDSegmentType.RNAVRunwayTransition).FirstOrDefault
                    If RnavRunwayTrans IsNot Nothing Then

                        Dim tmpArray = RnavRunwayTrans.TERP_Legs.ToArray

                        If RetList.Count > 0 Then
                            If RetList.Last.Identifier = tmpArray.First.Identifier Then
                                RetList.Remove(RetList.Last)
                            End If
                        End If
                        RetList.AddRange(tmpArray)
                    End If
                ' A runway transition puts its enroute and common-route siblings ahead of its own
                ' legs, so its legs end the list.
                Case P2A2021.SIDSegmentType.RunwayTransition

                    ' The enroute block leads the list, so it is added without a join check; which
                    ' transition is used depends on the order of Airport.SIDs.
                    Dim EnrouteTrans = (From sp In tmpAP.SIDs Where sp.Name = Name _
                                         AndAlso sp.SIDSegmentType = P2A2021.SIDSegmentType.EnrouteTransition).FirstOrDefault
                    If EnrouteTrans IsNot Nothing Then
                        Dim tmpArray = EnrouteTrans.TERP_Legs.ToArray
                        RetList.AddRange(tmpArray)
                    End If

                    Dim ComRoute = (From sp In tmpAP.SIDs Where sp.Name = Name _
                                                 AndAlso sp.SIDSegmentType = P2A2021.SIDSegmentType.CommonRoute).FirstOrDefault
                    If ComRoute IsNot Nothing Then
                        Dim tmpArray = ComRoute.TERP_Legs.ToArray
                        If RetList.Count > 0 Then
                            If RetList.Last.Identifier = tmpArray.First.Identifier Then
                                RetList.Remove(RetList.Last)
                            End If
                        End If
                        RetList.AddRange(tmpArray)
                    End If

                    Dim myArray = TERP_Legs.ToArray

                    If RetList.Count > 0 Then
                        If RetList.Last.Identifier = myArray.First.Identifier Then
                            RetList.Remove(RetList.Last)
                        End If
                    End If

                    RetList.AddRange(myArray)
                ' RNAV counterpart of the runway-transition case, looking up only RNAV siblings.
                Case P2A2021.SIDSegmentType.RNAVRunwayTransition

                    Dim RnavEnrouteTrans = (From sp In tmpAP.SIDs Where sp.Name = Name _
                                         AndAlso sp.SIDSegmentType = P2A2021.SIDSegmentType.RNAVEnrouteTransition).FirstOrDefault
                    If RnavEnrouteTrans IsNot Nothing Then
                        Dim tmpArray = RnavEnrouteTrans.TERP_Legs.ToArray
                        RetList.AddRange(tmpArray)
                    End If

                    Dim ComRoute = (From sp In tmpAP.SIDs Where sp.Name = Name _
                                                 AndAlso sp.SIDSegmentType = P2A2021.SIDSegmentType.RNAVCommonRoute).FirstOrDefault
                    If ComRoute IsNot Nothing Then
                        Dim tmpArray = ComRoute.TERP_Legs.ToArray
                        If RetList.Count > 0 Then
                            If RetList.Last.Identifier = tmpArray.First.Identifier Then
                                RetList.Remove(RetList.Last)
                            End If
                        End If
                        RetList.AddRange(tmpArray)
                    End If

                    Dim myArray = TERP_Legs.ToArray

                    If RetList.Count > 0 Then
                        If RetList.Last.Identifier = myArray.First.Identifier Then
                            RetList.Remove(RetList.Last)
                        End If
                    End If

                    RetList.AddRange(myArray)
                ' A common route places its own legs between the enroute sibling and the runway
                ' sibling.
                Case P2A2021.SIDSegmentType.CommonRoute

                    Dim EnrouteTrans = (From sp In tmpAP.SIDs Where sp.Name = Name _
                                         AndAlso sp.SIDSegmentType = P2A2021.SIDSegmentType.EnrouteTransition).FirstOrDefault
                    If EnrouteTrans IsNot Nothing Then
                        Dim tmpArray = EnrouteTrans.TERP_Legs.ToArray
                        RetList.AddRange(tmpArray)
                    End If

                    Dim myArray = TERP_Legs.ToArray

                    If RetList.Count > 0 Then
                        If RetList.Last.Identifier = myArray.First.Identifier Then
                            RetList.Remove(RetList.Last)
                        End If
                    End If

                    RetList.AddRange(myArray)

                    Dim RunwayTrans = (From sp In tmpAP.SIDs Where sp.Name = Name _
                                         AndAlso sp.SIDSegmentType = P2A2021.SIDSegmentType.RunwayTransition).FirstOrDefault
                    If RunwayTrans IsNot Nothing Then

                        Dim tmpArray = RunwayTrans.TERP_Legs.ToArray
                        If RetList.Count > 0 Then
                            If RetList.Last.Identifier = tmpArray.First.Identifier Then
                                RetList.Remove(RetList.Last)
                            End If
                        End If
                        RetList.AddRange(tmpArray)
                    End If
                ' RNAV counterpart of the common-route case, looking up only RNAV siblings.
                Case P2A2021.SIDSegmentType.RNAVCommonRoute

                    Dim RnavEnrouteTrans = (From sp In tmpAP.SIDs Where sp.Name = Name _
                                         AndAlso sp.SIDSegmentType = P2A2021.SIDSegmentType.RNAVEnrouteTransition).FirstOrDefault
                    If RnavEnrouteTrans IsNot Nothing Then
                        Dim tmpArray = RnavEnrouteTrans.TERP_Legs.ToArray
                        RetList.AddRange(tmpArray)
                    End If

                    Dim myArray = TERP_Legs.ToArray

                    If RetList.Count > 0 Then
                        If RetList.Last.Identifier = myArray.First.Identifier Then
                            RetList.Remove(RetList.Last)
                        End If
                    End If

                    RetList.AddRange(myArray)

                    Dim RnavRunwayTrans = (From sp In tmpAP.SIDs Where sp.Name = Name _
                                         AndAlso sp.SIDSegmentType = P2A2021.SIDSegmentType.RNAVRunwayTransition).FirstOrDefault
                    If RnavRunwayTrans IsNot Nothing Then

                        Dim tmpArray = RnavRunwayTrans.TERP_Legs.ToArray
                        If RetList.Count > 0 Then
                            If RetList.Last.Identifier = tmpArray.First.Identifier Then
                                RetList.Remove(RetList.Last)
                            End If
                        End If
                        RetList.AddRange(tmpArray)
                    End If
                ' Any other segment type yields an empty list, so SetCruiseAltitude then has no
                ' legs to change.
                Case Else


            End Select

            Return RetList
        End Get
    End Property

    Public ReadOnly Property FullName As String
        Get
            ' Transition name, procedure name and the highest-Id leg's identifier, joined by
            ' single spaces.
            Return TransitionName & " " & Name & " " & TransitionWaypoint.Identifier
        End Get

    End Property

    ''' <summary>
    ''' Inserts a space before the first character whose Val is positive, which is the first digit
    ''' from 1 to 9 ('0' gives 0 and is passed over); for example, "ABC2" becomes "ABC 2". A name
    ''' with no such digit is returned unchanged, and one starting with such a digit gains a leading
    ''' space.
    ''' </summary>
    Public ReadOnly Property SpokenName As String
        Get
            Dim StrLen As Integer = Name.Length - 1

            Dim idxNum As Integer = -1

            For idx As Integer = 0 To StrLen
                If Val(Name(idx)) > 0 Then
                    idxNum = idx
                    Exit For
                End If
            Next

            If idxNum > -1 Then
                Return Name.Substring(0, idxNum) & " " & Name.Substring(idxNum)
            Else
                Return Name
            End If

        End Get
    End Property
End Class
