''' <summary>
''' Pairs a GPS state with one trigger registered for that state.
''' </summary>
Public Class GPSStateTrigger
    Property State As GPSState
    Property Trigger As GPSTrigger
End Class
