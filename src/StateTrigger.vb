''' <summary>
''' Holds one FlightState paired with one FlightTrigger, both freely settable.
''' </summary>
Public Class StateTrigger
    Property State As FlightState
    Property Trigger As FlightTrigger

End Class
