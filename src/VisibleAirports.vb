''' <summary>
''' The airports inside the current map view.
''' </summary>
Public Class VisibleAirports
    Inherits List(Of Airport)
End Class
