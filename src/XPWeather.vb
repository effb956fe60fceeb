Imports System.Globalization
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Xml

''' <summary>
''' Weather settings shared by the weather sources and their users.
''' </summary>
Public Module modWXGlobals
    ''' <summary>The weather source the pilot chose.</summary>
    Public gCurWxSource As String = ""
    ''' <summary>Set to make the next weather read fetch again.</summary>
    Public gForceWxUpdate As Boolean
    ''' <summary>Minutes a fetched report stays current.</summary>
    Public gWXRefreshTime As Integer = 5
    ''' <summary>NM within which a reporting station may stand in for an airport without a report.</summary>
    Public gMaxNearbyWxDist As Integer = 100
    Public gASNWeatherFolder As String = ""
    Public gOPUSWeatherFolder As String = ""
    Public gREXWeatherFolder As String = ""
    Public gFSGRWFolder As String = ""
    Public gXplaneRootWXFolder As String = ""
End Module

''' <summary>
''' The weather of airports for ATC, from the source chosen in the settings (the simulator unless
''' another is chosen). Reports are kept for gWXRefreshTime minutes; a report that differs from the
''' one kept raises WeatherChanged, and each refresh period ends with WeatherRefreshed.
''' </summary>
Public Class XPWeather

    Public Shared Event WeatherChanged(NewW As METAR)
    Public Shared Event WeatherRefreshed()

    Private Shared ReadOnly mCache As New Dictionary(Of String, Tuple(Of METAR, Date))(StringComparer.OrdinalIgnoreCase)
    Private Shared mSeconds As Integer

    ''' <summary>The source the last report was taken from (gCurWxSource at that time).</summary>
    Public Shared Property CurrentWeatherSource As String = ""

    ''' <summary>The stations' METARs as an XML document (elements METAR with station_id, latitude,
    ''' longitude, raw_text) once loaded; Nothing before.</summary>
    Public Shared Property METARXMLDoc As XmlDocument

    ''' <summary>
    ''' The station's weather; a kept report younger than gWXRefreshTime minutes unless Force.
    ''' Nothing when no source answers.
    ''' </summary>
    Public Shared Function GetWeather(ICAO As String, Force As Boolean) As METAR
        If String.IsNullOrEmpty(ICAO) Then Return Nothing
        Dim kept As Tuple(Of METAR, Date) = Nothing
        SyncLock mCache
            mCache.TryGetValue(ICAO, kept)
        End SyncLock
        If kept IsNot Nothing AndAlso Not Force AndAlso Now.Subtract(kept.Item2).TotalMinutes <= gWXRefreshTime AndAlso
            CurrentWeatherSource = gCurWxSource Then Return kept.Item1

        Dim wx As METAR = Nothing
        Try
            ' The source chosen in the settings (frmConfig's weather buttons); the add-ons' readers
            ' read their files in the folders the settings name. NOAA's reports are downloaded
            ' (METARXMLDoc): no download is made, so that source fails as a failed download, with no
            ' report. Any other value (none chosen, "SIM") takes the simulator's weather.
            Select Case gCurWxSource
                Case "ASN" : wx = New SIMWeather().GetASNWeather(ICAO)
                Case "OPUS" : wx = New SIMWeather().GetOPUSWeather(ICAO)
                Case "FSGRW" : wx = New SIMWeather().GetFSGRWeather(ICAO)
                Case "REX" : wx = New SIMWeather().GetREXWeather(ICAO)
                Case "NOAA"
                    Trace.WriteLine("Weather for " & ICAO & ": no NOAA download")
                Case Else
                    If gSim IsNot Nothing AndAlso gSim.IsConnected AndAlso SIMWeather.IsConnectedToSim Then
                        wx = New SIMWeather().GetSimWeather(ICAO)
                    End If
            End Select
        Catch ex As Exception
            Trace.WriteLine("Weather for " & ICAO & " failed: " & ex.Message)
            wx = Nothing
        End Try
        CurrentWeatherSource = gCurWxSource
        If wx Is Nothing Then Return If(kept IsNot Nothing, kept.Item1, Nothing)

        SyncLock mCache
            mCache(ICAO) = Tuple.Create(wx, Now)
        End SyncLock
        If kept Is Nothing OrElse kept.Item1 Is Nothing OrElse kept.Item1.FullString <> wx.FullString Then RaiseEvent WeatherChanged(wx)
        Return wx
    End Function

    ''' <summary>
    ''' The station's terminal forecast text from the chosen source's forecast reader (ASN, OPUS,
    ''' REX files); "" for the others: the simulator gives no forecast, FSGRW has no forecast
    ''' reader, and NOAA's forecasts would be downloaded.
    ''' </summary>
    Public Shared Function GetTAF(ICAO As String) As String
        If String.IsNullOrEmpty(ICAO) Then Return ""
        Try
            Select Case gCurWxSource
                Case "ASN" : Return New SIMWeather().GetASNTAF(ICAO)
                Case "OPUS" : Return New SIMWeather().GetOPUSTAF(ICAO)
                Case "REX" : Return New SIMWeather().GetREXTAF(ICAO)
            End Select
        Catch ex As Exception
            Trace.WriteLine("Forecast for " & ICAO & " failed: " & ex.Message)
        End Try
        Return ""
    End Function

    ''' <summary>The nearest station within RangeNM of Pos that has a report (kept or in the METAR
    ''' document); "" when none.</summary>
    Public Shared Function GetNearestReportingWxStation(Pos As GeoPoint, RangeNM As Integer) As String
        If Pos Is Nothing Then Return ""
        Dim best As String = ""
        Dim bestDist As Double = RangeNM
        If METARXMLDoc IsNot Nothing Then
            For Each n As XmlNode In METARXMLDoc.GetElementsByTagName("METAR")
                Dim id = n.SelectSingleNode("station_id")?.InnerText
                Dim lat = n.SelectSingleNode("latitude")?.InnerText
                Dim lon = n.SelectSingleNode("longitude")?.InnerText
                If id Is Nothing OrElse lat Is Nothing OrElse lon Is Nothing Then Continue For
                Dim p As New GeoPoint(Single.Parse(lat, CultureInfo.InvariantCulture), Single.Parse(lon, CultureInfo.InvariantCulture))
                Dim d As Double = Pos(p)
                If d <= bestDist Then bestDist = d : best = id
            Next
        End If
        If best = "" Then
            SyncLock mCache
                For Each icao In mCache.Keys.ToList
                    Dim apt = FlightData.GetAirport(icao, False, True)
                    If apt Is Nothing OrElse apt.Position Is Nothing Then Continue For
                    Dim d As Double = Pos(apt.Position)
                    If d <= bestDist Then bestDist = d : best = icao
                Next
            End SyncLock
        End If
        Return best
    End Function

    ''' <summary>
    ''' Once a second (main timer): when gWXRefreshTime minutes have passed, or a refresh is forced,
    ''' the kept reports expire and WeatherRefreshed is raised so users fetch again. The first call
    ''' (at start-up) raises it at once.
    ''' </summary>
    Public Shared Sub OnSecondTimerFired()
        Dim due As Boolean = mSeconds = 0 OrElse mSeconds >= Math.Max(1, gWXRefreshTime) * 60 OrElse gForceWxUpdate
        mSeconds += 1
        If Not due Then Exit Sub
        mSeconds = 1
        SyncLock mCache
            mCache.Clear()
        End SyncLock
        RaiseEvent WeatherRefreshed()
    End Sub

    ''' <summary>
    ''' Decodes a METAR text such as "KSEA 141653Z 16012G20KT 10SM FEW030 BKN250 12/04 A3012".
    ''' ObsTime, when given (ddHHmmZ or HHmm), overrides the report's own time.
    ''' </summary>
    Public Shared Function DecodeMETARString(ObsTime As String, MetarText As String) As METAR
        If String.IsNullOrWhiteSpace(MetarText) Then Return Nothing
        Dim m As New METAR With {.FullString = MetarText.Trim()}
        Dim tokens = m.FullString.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).ToList
        If tokens.Count > 0 AndAlso (tokens(0) = "METAR" OrElse tokens(0) = "SPECI") Then tokens.RemoveAt(0)
        If tokens.Count = 0 Then Return Nothing
        m.ICAO = tokens(0)
        m.SkyCondition = SkyCondition.CLR
        Dim precip As New List(Of String), obsc As New List(Of String)
        Dim visParts As New List(Of String)

        For i = 1 To tokens.Count - 1
            Dim t = tokens(i)
            If t = "RMK" OrElse t = "TEMPO" OrElse t = "BECMG" Then Exit For
            Dim mt As Match
            mt = Regex.Match(t, "^(\d{2})(\d{2})(\d{2})Z$")
            If mt.Success Then
                m.ObservationTime = ReportTime(CInt(mt.Groups(1).Value), CInt(mt.Groups(2).Value), CInt(mt.Groups(3).Value))
                Continue For
            End If
            mt = Regex.Match(t, "^(\d{3}|VRB)(\d{2,3})(G(\d{2,3}))?(KT|MPS)$")
            If mt.Success Then
                Dim f = If(mt.Groups(5).Value = "MPS", 1.943844, 1.0)
                m.WindDirStr = mt.Groups(1).Value
                m.WindDirection = If(mt.Groups(1).Value = "VRB", 0, CInt(mt.Groups(1).Value))
                m.WindSpeedKts = CInt(Math.Round(CInt(mt.Groups(2).Value) * f))
                If mt.Groups(4).Success Then m.WindGustKts = CInt(Math.Round(CInt(mt.Groups(4).Value) * f))
                Continue For
            End If
            If t = "CAVOK" Then
                m.VisibilitySM = "CAVOK" : m.SkyCondition = SkyCondition.CAVOK
                Continue For
            End If
            mt = Regex.Match(t, "^(M|P)?(\d+(/\d+)?)SM$")
            If mt.Success Then
                visParts.Add(mt.Groups(2).Value)
                m.VisibilitySM = String.Join(" ", visParts)
                visParts.Clear()
                Continue For
            End If
            If Regex.IsMatch(t, "^\d$") AndAlso i + 1 < tokens.Count AndAlso tokens(i + 1).EndsWith("SM") Then
                visParts.Add(t)
                Continue For
            End If
            mt = Regex.Match(t, "^(\d{4})(NDV)?$")
            If mt.Success AndAlso String.IsNullOrEmpty(m.VisibilitySM) Then
                m.SetVisibilityMeters(CInt(mt.Groups(1).Value))
                Continue For
            End If
            mt = Regex.Match(t, "^(FEW|SCT|BKN|OVC|VV)(\d{3})")
            If mt.Success Then
                Dim cov = If(mt.Groups(1).Value = "VV", SkyCondition.OVC, CType([Enum].Parse(GetType(SkyCondition), mt.Groups(1).Value), SkyCondition))
                m.CloudDecks.Add(New CloudDeck With {.CloudCoverage = cov, .BaseInFeet = CInt(mt.Groups(2).Value) * 100})
                If cov > m.SkyCondition Then m.SkyCondition = cov
                Continue For
            End If
            If t = "SKC" OrElse t = "CLR" OrElse t = "NSC" OrElse t = "NCD" Then
                m.SkyCondition = SkyCondition.CLR
                Continue For
            End If
            mt = Regex.Match(t, "^(M?\d{2})/(M?\d{2})?$")
            If mt.Success Then
                m.Temperature = Temp(mt.Groups(1).Value)
                If mt.Groups(2).Success AndAlso mt.Groups(2).Value <> "" Then m.DewPoint = Temp(mt.Groups(2).Value)
                Continue For
            End If
            mt = Regex.Match(t, "^A(\d{4})$")
            If mt.Success Then
                m.Altimeter = CSng(CInt(mt.Groups(1).Value) / 100.0)
                m.QNH = CSng(Math.Round(m.Altimeter / 0.02953))
                Continue For
            End If
            mt = Regex.Match(t, "^Q(\d{4})$")
            If mt.Success Then
                m.SetQNH(CInt(mt.Groups(1).Value))
                Continue For
            End If
            mt = Regex.Match(t, "^(\+|-|VC)?(MI|PR|BC|DR|BL|SH|TS|FZ)?((DZ|RA|SN|SG|IC|PL|GR|GS|UP)+)$")
            If mt.Success Then precip.Add(t) : Continue For
            mt = Regex.Match(t, "^(MI|PR|BC|DR|BL|FZ)?(BR|FG|FU|VA|DU|SA|HZ|PY)$")
            If mt.Success Then obsc.Add(t) : Continue For
        Next
        m.Precipitation = String.Join(" ", precip)
        m.Obscuration = String.Join(" ", obsc)
        If m.Altimeter = 0 Then m.Altimeter = 29.92F : m.QNH = 1013

        Dim tm = Regex.Match(If(ObsTime, "").Trim(), "^(?:(\d{2}))?(\d{2})(\d{2})Z?$")
        If tm.Success Then
            Dim day = If(tm.Groups(1).Success AndAlso tm.Groups(1).Value <> "", CInt(tm.Groups(1).Value), Date.UtcNow.Day)
            m.ObservationTime = ReportTime(day, CInt(tm.Groups(2).Value), CInt(tm.Groups(3).Value))
        End If
        Return m
    End Function

    Private Shared Function Temp(s As String) As Integer
        Return If(s.StartsWith("M"), -CInt(s.Substring(1)), CInt(s))
    End Function

    ''' <summary>The UTC time of a report made on day/hour/minute of this or the previous month.</summary>
    Private Shared Function ReportTime(day As Integer, hour As Integer, minute As Integer) As Date
        Dim now = Date.UtcNow
        Dim month = New Date(now.Year, now.Month, 1, 0, 0, 0, DateTimeKind.Utc)
        If day > now.Day + 1 Then month = month.AddMonths(-1)
        Try
            Return month.AddDays(day - 1).AddHours(hour).AddMinutes(minute)
        Catch ex As ArgumentOutOfRangeException
            Return now
        End Try
    End Function
End Class
