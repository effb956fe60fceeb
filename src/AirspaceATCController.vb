''' <summary>
''' Pairs one Airspace_Id with one ATCController_Id as a link record.
''' </summary>
Public Class AirspaceATCController
    Property Airspace_Id As Integer
    Property ATCController_Id As Integer
End Class
