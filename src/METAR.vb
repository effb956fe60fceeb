''' <summary>
''' One weather report for a station, as the weather sources decode it and the ATIS, runway
''' selection and weather windows read it. Altimeter is in inches of mercury, QNH in millibars,
''' VisibilitySM is the text of the visibility in statute miles ("10", "3/4", "CAVOK").
''' </summary>
Public Class METAR

    Public Property ICAO As String = ""
    Public Property FullString As String = ""
    Public Property ObservationTime As DateTime = DateTime.UtcNow
    Public Property WindDirection As Integer
    Public Property WindDirStr As String = ""
    Public Property WindSpeedKts As Integer
    Public Property WindGustKts As Integer
    Public Property VisibilitySM As String = ""
    Public Property SkyCondition As SkyCondition = SkyCondition.CLR
    Public Property CloudDecks As New List(Of CloudDeck)
    Public Property Precipitation As String = ""
    Public Property Obscuration As String = ""
    Public Property Temperature As Integer
    Public Property DewPoint As Integer
    Public Property Altimeter As Single
    Public Property QNH As Single

    ''' <summary>
    ''' Starts this report from the simulator's weather at the station. The simulator link gives no
    ''' decoded fields here, so only the station and the observation time are set; the caller's
    ''' fallbacks (the METAR text of the station) fill the rest.
    ''' </summary>
    Public Sub InitFromSimWX(SimWeather As Object, ICAOCode As String)
        ICAO = ICAOCode
        ObservationTime = DateTime.UtcNow
        If SimWeather IsNot Nothing Then FullString = ICAOCode
    End Sub

End Class

''' <summary>
''' One cloud layer: coverage and base in feet above ground.
''' </summary>
Public Class CloudDeck
    Public Property BaseInFeet As Integer
    Public Property CloudCoverage As SkyCondition
End Class
