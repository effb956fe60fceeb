''' <summary>
''' A controller (frequency) of an airport, or of an airspace for centres. Type, Frequency and
''' Airport are stored; ControllerType, Freq and Apt read the same values.
''' </summary>
Partial Public Class ATCController
    Public Sub New()
        Me.Position = New GeoPoint
        Me.Airspaces = New HashSet(Of Airspace)
    End Sub

    Public Property Id As Integer
    Public Property Name As String
    Public Property Type As ATCControllerType?
    Public Property Frequency As Single?
    Public Property UserModified As Boolean?
    Public Property Airport_Id As Integer?
    Public Property Position As GeoPoint

    Public Overridable Property Airport As Airport
    Public Overridable Property Airspaces As ICollection(Of Airspace)
End Class
