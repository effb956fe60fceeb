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
    ''' pressure, temperature, dew point and visibility, and its text in METAR form, e.g.
    ''' "KSFO 141653Z 28005KT 9999 15/08 A2992" (the pressure as the altimeter in US units, else as
    ''' QNH "Q1013").
    ''' </summary>
    Public Sub InitFromSimWX(SimWeather As Object, ICAOCode As String)
        ICAO = ICAOCode
        ObservationTime = DateTime.UtcNow
        If SimWeather Is Nothing Then Exit Sub
        WindDirection = CInt(SimWeather.WindDirectionDegrees)
        WindDirStr = WindDirection.ToString("000")
        WindSpeedKts = CInt(SimWeather.WindSpeedKnots)
        SetQNH(CSng(SimWeather.PressureQNHMillibars))
        Temperature = CInt(SimWeather.TemperatureCelsius)
        DewPoint = CInt(SimWeather.DewPointCelsius)
        SetVisibilityMeters(CInt(SimWeather.VisibilityMetres))
        Dim ci = Globalization.CultureInfo.InvariantCulture
        FullString = String.Join(" ", ICAOCode, ObservationTime.ToString("ddHHmm", ci) & "Z",
                                 If(WindSpeedKts = 0, "00000", WindDirStr & WindSpeedKts.ToString("00", ci)) & "KT",
                                 Math.Min(9999, CInt(SimWeather.VisibilityMetres)).ToString("0000", ci),
                                 MetarTemperature(Temperature) & "/" & MetarTemperature(DewPoint),
                                 If(gUnitsOfMeasure = InternationalUnitValue.US, "A" & (Altimeter * 100).ToString("0000", ci), "Q" & QNH.ToString("0000", ci)))
    End Sub

    ''' <summary>A temperature as a METAR writes it: two digits, "M" below zero (M05).</summary>
    Private Shared Function MetarTemperature(Celsius As Integer) As String
        Return If(Celsius < 0, "M", "") & Math.Abs(Celsius).ToString("00", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The pressure in whole millibars, and the altimeter setting in inches it gives
    ''' (1013.25 gives 1013 and 29.92).</summary>
    Friend Sub SetQNH(Millibars As Single)
        QNH = CSng(Math.Round(Millibars))
        Altimeter = CSng(Math.Round(Millibars * 0.02953, 2))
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
