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
