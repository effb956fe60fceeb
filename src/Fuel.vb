''' <summary>
''' Holds one fuel entry: an optional type and availability, linked by FuelPoint_Id to its owning
''' FuelPoint.
''' </summary>
Public Class Fuel

    'Identification
    Public Property Id As Integer

    'Main attributes
    Public Property Type As FuelType?
    Public Property Availability As FuelAvailability?

    'Relations
    Public Property FuelPoint_Id As Integer
    Public Overridable Property FuelPoint As FuelPoint

End Class
