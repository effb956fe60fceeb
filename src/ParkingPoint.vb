''' <summary>
''' Declares the ParkingPoint type, which holds no members, state or behaviour.
''' </summary>
Public Class ParkingPoint

End Class
