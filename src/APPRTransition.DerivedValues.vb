Imports System.ComponentModel.DataAnnotations.Schema

''' <summary>
''' Values of an approach transition worked out from its stored columns and legs. None is stored.
''' </summary>
Partial Public Class APPRTransition

    <NotMapped>
    Public ReadOnly Property Ident As String
        Get
            Return Name
        End Get
    End Property

    <NotMapped>
    Public ReadOnly Property TransitionName As String
        Get
            Return Name
        End Get
    End Property

    ''' <summary>
    ''' A transition without legs can't be flown.
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property Active As Boolean
        Get
            Return TERP_Legs IsNot Nothing AndAlso TERP_Legs.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Length of the transition in NM.
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property Distance As Single
        Get
            Return TotalDistance
        End Get
    End Property

    ''' <summary>
    ''' A transition named after a fix; the others (no name, "ALL", vectors) are random ones.
    ''' </summary>
    ''' <summary>
    ''' NM from Pos to the transition's first fix plus the transition's length (its length alone
    ''' when Pos or the fix has no position).
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property TotalDistance(ByVal Pos As GeoPoint) As Single
        Get
            Dim d As Single = TotalDistance
            If Pos Is Nothing OrElse Pos.IsEmpty OrElse TERP_Legs Is Nothing OrElse TERP_Legs.Count = 0 Then Return d
            Dim first = TERP_Legs.OrderBy(Function(l) l.Id).First
            If first.Position Is Nothing OrElse first.Position.IsEmpty Then Return d
            Return d + Pos.DistanceTo(first.Position)
        End Get
    End Property

    ''' <summary>
    ''' The fix where the transition is joined from the route (its stored fix, else its first leg).
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property ExitFix As String
        Get
            If Not String.IsNullOrEmpty(TransitionFixICAO) Then Return TransitionFixICAO
            If TERP_Legs Is Nothing OrElse TERP_Legs.Count = 0 Then Return ""
            Return TERP_Legs.OrderBy(Function(l) l.Id).First.Identifier
        End Get
    End Property

    <NotMapped>
    Public ReadOnly Property Named As Boolean
        Get
            Return Not String.IsNullOrEmpty(Name) AndAlso Name.ToUpper <> "ALL" AndAlso Not Name.ToUpper.StartsWith("VECTOR")
        End Get
    End Property

    <NotMapped>
    Public ReadOnly Property Random As Boolean
        Get
            Return Not Named
        End Get
    End Property

    <NotMapped>
    Public ReadOnly Property Runway As Runway
        Get
            If FINALApproach Is Nothing Then Return Nothing
            Return FINALApproach.Runway
        End Get
    End Property

    ''' <summary>
    ''' The fixes of the transition in order.
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property TransitionFixes As List(Of TransitionFix)
        Get
            If TERP_Legs Is Nothing Then Return New List(Of TransitionFix)
            Return TERP_Legs.OrderBy(Function(l) l.Id).Where(Function(l) Not String.IsNullOrEmpty(l.Identifier)).
                Select(Function(l) New TransitionFix With {.FixID = l.Identifier, .Position = l.Position}).ToList
        End Get
    End Property

    ''' <summary>
    ''' The transition can be flown by the aircraft: it has legs, and its first fix has a position.
    ''' </summary>
    Public Function IsEnabledForAircraft(ByVal Acft As Object) As Boolean
        If Not Active Then Return False
        Dim first = TERP_Legs.OrderBy(Function(l) l.Id).First
        Return first.Position IsNot Nothing
    End Function

End Class

''' <summary>
''' One fix of an approach transition.
''' </summary>
Public Class TransitionFix
    Public Property FixID As String
    Public Property Position As GeoPoint
End Class
