''' <summary>
''' Plain property bag describing one chart: its state, city and airport identifiers, its name, a
''' ChartType category and an associated PDF file name.
''' </summary>
Public Class ChartInfo
    Property StateCode As String
    Property StateName As String
    Property CityName As String
    Property AirportName As String
    Property AirportCode As String
    Property ICAO_Code As String
    Property Name As String ' Chart Name
    Property Type As ChartType
    Property PDFName As String
End Class
