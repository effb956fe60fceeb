Imports System.ComponentModel.DataAnnotations.Schema

''' <summary>
''' Values of a SID segment worked out from its legs and its sibling segments (the segments of the
''' airport with the same SID name). None is stored.
''' </summary>
Partial Public Class SID

    <NotMapped>
    Public ReadOnly Property SIDName As String
        Get
            Return Name
        End Get
    End Property

    <NotMapped>
    Public ReadOnly Property Named As Boolean
        Get
            Return Not String.IsNullOrEmpty(Name)
        End Get
    End Property

    ''' <summary>
    ''' A segment without legs can't be flown.
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property Active As Boolean
        Get
            Return TERP_Legs IsNot Nothing AndAlso TERP_Legs.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Name of the en-route transition ("" for the other segment kinds).
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property EnrouteTransName As String
        Get
            If SIDSegmentType.HasValue AndAlso {P2A2021.SIDSegmentType.EnrouteTransition, P2A2021.SIDSegmentType.RNAVEnrouteTransition}.Contains(SIDSegmentType.Value) Then
                Return TransitionName
            End If
            Return ""
        End Get
    End Property

    <NotMapped>
    Public ReadOnly Property SubName As String
        Get
            Return TransitionName
        End Get
    End Property

    ''' <summary>
    ''' The leg where the SID hands over to the route (the transition fix).
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property ActiveApproachTransition As TERP_Leg
        Get
            Return TransitionWaypoint
        End Get
    End Property

    ''' <summary>
    ''' All segments of this SID (same name) at the airport.
    ''' </summary>
    Private ReadOnly Property Segments As List(Of SID)
        Get
            If Airport Is Nothing OrElse Airport.SIDs Is Nothing Then Return New List(Of SID) From {Me}
            Return Airport.SIDs.Where(Function(s) s.Name = Name).ToList
        End Get
    End Property

    ''' <summary>
    ''' The whole SID for each runway it serves: the joined legs (FullSIDTERP_Legs) named by the
    ''' runway transition.
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property FullSID As List(Of NamedLegList)
        Get
            Dim ret As New List(Of NamedLegList)
            For Each s In Segments.Where(Function(x) x.SIDSegmentType.HasValue AndAlso
                    {P2A2021.SIDSegmentType.RunwayTransition, P2A2021.SIDSegmentType.RNAVRunwayTransition}.Contains(x.SIDSegmentType.Value))
                Dim l As New NamedLegList With {.Name = s.TransitionName}
                l.AddRange(s(s.TransitionName))
                ret.Add(l)
            Next
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' Last leg of an en-route transition segment (where it leaves for the route); Nothing for
    ''' the other segment kinds.
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property EnrouteTransitionWpt As TERP_Leg
        Get
            If String.IsNullOrEmpty(EnrouteTransName) Then Return Nothing
            Return TransitionWaypoint
        End Get
    End Property

    ''' <summary>
    ''' Legs of this SID's common route(s), in order.
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property CommonLegs As List(Of TERP_Leg)
        Get
            Return Segments.Where(Function(x) x.SIDSegmentType.HasValue AndAlso
                    {P2A2021.SIDSegmentType.CommonRoute, P2A2021.SIDSegmentType.RNAVCommonRoute}.Contains(x.SIDSegmentType.Value)).
                SelectMany(Function(x) x.TERP_Legs.OrderBy(Function(l) l.Id)).ToList
        End Get
    End Property

    ''' <summary>
    ''' Runways this SID serves: the names of its runway transitions ("ALL RWYS" when a common
    ''' route serves every runway), with and without the "RW" prefix.
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property RunwaysServed As List(Of String)
        Get
            Dim ret As New List(Of String)
            For Each s In Segments.Where(Function(x) x.SIDSegmentType.HasValue)
                Select Case s.SIDSegmentType.Value
                    Case P2A2021.SIDSegmentType.RunwayTransition, P2A2021.SIDSegmentType.RNAVRunwayTransition
                        If Not String.IsNullOrEmpty(s.TransitionName) Then
                            ret.Add(s.TransitionName)
                            If s.TransitionName.StartsWith("RW") Then ret.Add(s.TransitionName.Substring(2))
                        End If
                    Case P2A2021.SIDSegmentType.CommonRoute, P2A2021.SIDSegmentType.RNAVCommonRoute
                        If String.IsNullOrEmpty(s.TransitionName) OrElse s.TransitionName = "ALL" Then ret.Add("ALL RWYS")
                End Select
            Next
            Return ret.Distinct.ToList
        End Get
    End Property

    <NotMapped>
    Public ReadOnly Property RwyNames As List(Of String)
        Get
            Return RunwaysServed
        End Get
    End Property

End Class

''' <summary>
''' A list of procedure legs with a name (the runway or transition it is for).
''' </summary>
Public Class NamedLegList
    Inherits List(Of TERP_Leg)
    Public Property Name As String
End Class
