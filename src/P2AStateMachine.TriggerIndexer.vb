Partial Public Class P2AStateMachine

    ''' <summary>The seconds-to-trigger estimate under its indexer name (same as SecondsTo).</summary>
    Public ReadOnly Property Item(Trigger As FlightTrigger) As Single
        Get
            Return SecondsTo(Trigger)
        End Get
    End Property

End Class
