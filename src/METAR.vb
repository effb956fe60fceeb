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
    ''' Fills this report from the simulator's weather at the station (FSUIPC's FsWeather): wind,
    ''' pressure, temperature, dew point and visibility.
    ''' </summary>
    Public Sub InitFromSimWX(SimWeather As Object, ICAOCode As String)
        ICAO = ICAOCode
        ObservationTime = DateTime.UtcNow
        If SimWeather Is Nothing Then Exit Sub
        FullString = ICAOCode
        WindDirection = CInt(SimWeather.WindDirectionDegrees)
        WindDirStr = WindDirection.ToString("000")
        WindSpeedKts = CInt(SimWeather.WindSpeedKnots)
        SetQNH(CInt(Math.Round(SimWeather.PressureQNHMillibars)))
        Temperature = CInt(SimWeather.TemperatureCelsius)
        DewPoint = CInt(SimWeather.DewPointCelsius)
        SetVisibilityMeters(CInt(SimWeather.VisibilityMetres))
    End Sub

    ''' <summary>The pressure in millibars, and the altimeter setting in inches it gives.</summary>
    Friend Sub SetQNH(Millibars As Integer)
        QNH = Millibars
        Altimeter = CSng(Math.Round(QNH * 0.02953, 2))
    End Sub

    ''' <summary>The visibility from metres, in statute miles; 9999 (10 km or more) is "10".</summary>
    Friend Sub SetVisibilityMeters(Meters As Integer)
        VisibilitySM = If(Meters >= 9999, "10", Math.Round(Meters / 1609.344, 1).ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub

End Class

''' <summary>
''' One cloud layer: coverage and base in feet above ground.
''' </summary>
Public Class CloudDeck
    Public Property BaseInFeet As Integer
    Public Property CloudCoverage As SkyCondition
End Class
