''' <summary>
''' Models an approach transition linked to a final approach and an airport, holding its procedure
''' legs. TotalDistance and ActiveWaypoints compute from those legs on first read and cache the
''' result in private fields.
''' </summary>
Public Class APPRTransition
    Public Property Id As Integer
    Public Property Name As String
    Public Property TransitionFixICAO As String
    Public Property RunwayName As String

    Public Property FINALApproach_Id As Integer
    Public Property Airport_Id As Integer

	Public Overridable Property FINALApproach As FINALApproach
    Public Overridable Property Airport As Airport

    Public Overridable Property TERP_Legs As ICollection(Of TERP_Leg) = New HashSet(Of TERP_Leg)


	Public ReadOnly Property Identifier
		Get
			Return Me.Name
		End Get
	End Property

	Private _TotalDistance As Single
	Public ReadOnly Property TotalDistance As Single
		Get
			' A sum of exactly zero counts as not yet computed, so fewer than two positioned legs
			' means recomputing on every read.
			If _TotalDistance = 0 Then
				Dim arr As New List(Of TERP_Leg)
				arr.AddRange(Me.TERP_Legs)
				arr.RemoveAll(Function(p) p.Position Is Nothing OrElse p.Position.IsEmpty)
				For i = 1 To arr.Count - 1
					If arr(i).Position IsNot Nothing AndAlso arr(i - 1).Position IsNot Nothing AndAlso Not arr(i).Position.IsEmpty AndAlso Not arr(i - 1).Position.IsEmpty Then
						' Adds the distance from the previous positioned leg, following the
						' collection's enumeration order.
						_TotalDistance += arr(i).Position(arr(i - 1).Position)
					End If
				Next


				' Any leg typed after FAF adds a fixed 6.0 for the route still left before the
				' final.
				If arr.Any(Function(l) l.Type > FPWptType.FAF) Then
					_TotalDistance += 6.0	'Remaining route until FINAL beginings
				End If

			End If

			Return _TotalDistance
		End Get
	End Property

	Private _ActiveWaypoints As New List(Of FPWpt)

	Public ReadOnly Property ActiveWaypoints As List(Of FPWpt)
        Get
			If _ActiveWaypoints.Count = 0 Then
				If Me.FINALApproach IsNot Nothing Then
					' Needs Airport and its MagVar value; an empty result is rebuilt on the next
					' read.
					_ActiveWaypoints = AddFPWaypoints(Me.TERP_Legs.ToList, FPWptOwnerType.APPR, Name + " - " + Me.FINALApproach.FullName, Me.Airport.MagVar.Value, Me.FINALApproach)
				End If
			End If
			Return _ActiveWaypoints
		End Get
    End Property

End Class
