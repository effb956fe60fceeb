' Adds to the shared global module an enum of direct-to request outcomes and parameterless
' delegate types for AI traffic added and removed events.
Partial Public Module modSimGlobal

    ''' <summary>
    ''' Members take implicit values 0 to 6 in declared order, so reordering them changes any stored
    ''' or compared numbers.
    ''' </summary>
    Public Enum DirectToResult
        Approved
        NewTOD
        NewDescentRate
        NoTODPositionChange
        NewTODAndDescentRate
        Disapproved
        InvalidInput
    End Enum

    ''' <summary>
    ''' These delegates carry no arguments, so a handler is not told which traffic changed.
    ''' </summary>
    Public Delegate Sub gAIAirborneTrafficAddedEventHandler()
    Public Delegate Sub gAIAirborneTrafficRemovedEventHandler()
    Public Delegate Sub gAIGroundTrafficAddedEventHandler()
    Public Delegate Sub gAIGroundTrafficRemovedEventHandler()
    Public Delegate Sub gAITrafficAddedEventHandler()
    Public Delegate Sub gAITrafficRemovedEventHandler()

End Module
