' Supplies METAR reports, TAF text and station lists for an airport from the weather source named
' by gCurWxSource. The sources are text files from several add-on weather engines, a REX XML file,
' X-Plane METAR files, or the running simulator through FSUIPC. Most file readers follow one path:
' check that the folder and file exist, read the whole file, find the ICAO code with string
' searches, cut out a substring, and pass it with a seven-character time field to
' XPWeather.DecodeMETARString. When a folder or file is missing or empty, most readers show a
' message box, reset gCurWxSource, call gOnUpdatedWeatherSource so the rest of the program sees
' the change, and return Nothing. The shared members read FSUIPC offsets directly:
' SimVersionNumber reads a version word, and GetActiveRunways writes a request block and polls for
' a stamped reply.
Imports FSUIPC
Imports System.Xml
Imports System.IO

Public Class SIMWeather
    '*******************************************************************
    'Get Weather from the Sim directly though FSUIPC4 or from the weather engine files
    '*******************************************************************

    Private Const WX_MSGBOX_STYLE As MsgBoxStyle = MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle)

    'FSUIPC 4 Var for Global Weather ***********************
    Private gWXServices As WeatherServices
    Private gWX As FsWeather
    '*******************************************************************

    'Wind Vars
    Private gWindStructOffset As Offset(Of UInteger) = New Offset(Of UInteger)("FSUIPC", &HCC04)
    Private gWindWeatherTypeOffset As Offset(Of String) = New Offset(Of String)("FSUIPC", &HCC08, 4)
    Private gWindZuluTime As Offset(Of Long) = New Offset(Of Long)("FSUIPC", &HCC10)
    Private gSimStartForWeatherTime As Offset(Of Long) = New Offset(Of Long)("FSUIPC", &HCC18)
    Private gWindList As Offset(Of Byte()) = New Offset(Of Byte())("FSUIPC", &HCC00, 1024)
    Private gWindEffect As Offset(Of UInteger) = New Offset(Of UInteger)("FSUIPC", &HCC24)

    ''' <summary>
    ''' Written only by a successful read in SimVersionNumber; a failed read returns 0 but leaves
    ''' the last cached value here.
    ''' </summary>
    Friend Shared mSimVersionNumber As Integer  'The Version number of the Sim currently running
    ''' <summary>
    ''' Gates every FSUIPC call in this class; it is set outside the shown code.
    ''' </summary>
    Public Shared IsConnectedToSim As Boolean

    '********FSUIPC OFFSETS**********************
    Private Shared gETSVersionNumber As Offset(Of UShort) = New Offset(Of UShort)("FSUIPC", &H3308)

    'Active runway request
    Private Shared mRunwayRequestCode As Object = 326599
    ''' <summary>
    ''' The runway offsets are declared in a different group from the weather offsets.
    ''' GetActiveRunways passes this group's name to Process, so each of those calls sends and reads
    ''' only this block.
    ''' </summary>
    Private Shared gRunwayRequest As Offset(Of Integer) = New Offset(Of Integer)("", &HD000)
    Private Shared gRunwayRequestICAO As Offset(Of String) = New Offset(Of String)("", &HD004, 4)
    ''' <summary>
    ''' Same address as gRunwayRequestICAO, so the reply's airport code replaces the one the request
    ''' wrote.
    ''' </summary>
    Private Shared gRunwayReplyICAO As Offset(Of String) = New Offset(Of String)("", &HD004, 4)
    Private Shared gRunwayReplyStamp As Offset(Of UInteger) = New Offset(Of UInteger)("", &HD008)
    ''' <summary>
    ''' Four bytes per offset, read as two (number, designator) pairs that GetRunwayName turns into
    ''' names.
    ''' </summary>
    Private Shared gRunwaysTakeoff As Offset(Of Byte()) = New Offset(Of Byte())("", &HD00C, 4)
    Private Shared gRunwaysLanding As Offset(Of Byte()) = New Offset(Of Byte())("", &HD010, 4)

    ''' <summary>
    ''' Every read makes a full FSUIPC Process round trip. It returns 0 when not connected or when
    ''' any exception is thrown, so callers cannot tell a failure from a version of 0.
    ''' </summary>
    Public Shared ReadOnly Property SimVersionNumber As Object
        Get
            If IsConnectedToSim Then
                Try
                    FSUIPCConnection.Process("FSUIPC")
                    mSimVersionNumber = gETSVersionNumber.Value
                    Return mSimVersionNumber
                Catch ex As Exception
                    Return 0
                End Try
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only the process names are lower-cased, so name must already be lower case to match. A
    ''' partial match counts, so any process whose name contains name returns True.
    ''' </summary>
    Public Shared Function IsProcessOpen(name As String) As Boolean
        For Each clsProcess As Process In Process.GetProcesses()
            If clsProcess.ProcessName.ToLower().Contains(name) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Shared ReadOnly Property IsSIMXPlane As Boolean
        Get
            ' Each access costs a FSUIPC round trip plus a scan of every running process, so
            ' callers that test it in a loop pay that cost each time.
            Return SimVersionNumber = 8 AndAlso Not IsProcessOpen("")
        End Get
    End Property

    ''' <summary>
    ''' Takes the first four characters of each matching element's first child as the station code.
    ''' That child's text must therefore have at least four characters. The list is empty until
    ''' XPWeather.METARXMLDoc has been loaded.
    ''' </summary>
    Public Function GEtNOAAWeatherStations() As List(Of String)
        If XPWeather.METARXMLDoc IsNot Nothing Then
            Return (From xNode As XmlNode In XPWeather.METARXMLDoc.GetElementsByTagName("")
                    Select xNode.FirstChild.InnerText.Substring(0, 4)).Distinct.ToList
        Else
            Return New List(Of String)
        End If
    End Function

    Public Function GetAllWeatherStations() As List(Of String)
        ' Each case hands off to one source's station reader; a source value that no case matches
        ' yields an empty list.
        Select Case gCurWxSource
            Case ""
                Return GetASNWeatherStations()
            Case ""
                Return GetFSGWeatherStations()
            Case ""
                Return GEtNOAAWeatherStations()
            Case ""
                Return GetOPUSWeatherStations()
            Case ""
                Return GetREXWeatherStations()
            Case ""
                ' The sim-backed source reads X-Plane's own METAR file only when IsSIMXPlane is
                ' true; otherwise it falls back to the NOAA list.
                If IsSIMXPlane Then
                    Return GetXPlaneWeatherStations()
                End If
                Return GEtNOAAWeatherStations()
            Case Else
                Return New List(Of String)
        End Select
    End Function

    ''' <summary>
    ''' Keeps a line only when it starts with a three- or four-character code that is repeated two
    ''' characters after the separator. For example, with iPos = 4, sICAO is characters 0-3 and
    ''' sICAO2 is characters 6-9. The length test 4*2+2 = 10 guarantees that index 9 exists.
    ''' </summary>
    Public Function GetASNWeatherStations() As List(Of String)
        Dim lstStations As New List(Of String)
        If File.Exists(gASNWeatherFolder & "") Then
            Dim sLines() As String = File.ReadAllLines(gASNWeatherFolder & "")
            For Each sLine As String In sLines
                Dim iPos As Integer = sLine.IndexOf("")
                If iPos > 2 AndAlso iPos < 5 AndAlso sLine.Length >= iPos * 2 + 2 Then
                    Dim sICAO As String = sLine.Substring(0, iPos)
                    Dim sICAO2 As String = sLine.Substring(iPos + 2, sICAO.Length)
                    If sICAO = sICAO2 Then
                        lstStations.Add(sICAO)
                    End If
                End If
            Next
            ' Distinct keeps the first occurrence of each code, in file order.
            lstStations = lstStations.Distinct.ToList
        End If
        Return lstStations
    End Function

    Public Function GetASNWeather(ICAOCode As String) As METAR
        Dim oNewMetar As New METAR
        If Not Directory.Exists(gASNWeatherFolder) Then
            MsgBox("", WX_MSGBOX_STYLE, "")
            gCurWxSource = ""
            gOnUpdatedWeatherSource()
            Return Nothing
        ElseIf File.Exists(gASNWeatherFolder & "") Then
            Dim sWX As String = FileIO.FileSystem.ReadAllText(gASNWeatherFolder & "")
            If String.IsNullOrEmpty(sWX) Then
                MsgBox("", WX_MSGBOX_STYLE, "")
                gCurWxSource = ""
                gOnUpdatedWeatherSource()
                Return Nothing
            Else
                ' Picks the first line that begins with the code, a separator and the code again,
                ' which is the same doubled form the station list accepts.
                sWX = (From sLine In sWX.Split(ControlChars.Lf)
                       Where sLine.StartsWith(ICAOCode & "" & ICAOCode)
                       Select sLine).FirstOrDefault
                If Not String.IsNullOrEmpty(sWX) Then
                    Dim iStart As Integer = sWX.IndexOf(ICAOCode)
                    If iStart < 0 Then
                        Return Nothing
                    End If
                    ' Steps through occurrences of the code until the six characters that start
                    ' six places after one occurrence contain another. The next statement then
                    ' moves to the following occurrence, which is where the METAR text is cut
                    ' from.
                    Do Until sWX.Substring(iStart + 6, 6).Contains(ICAOCode)
                        iStart = sWX.IndexOf(ICAOCode, iStart + 1)
                    Loop
                    iStart = sWX.IndexOf(ICAOCode, iStart + 1)
                    ' The report runs from iStart to the next terminator, or to the end of the
                    ' line when there is none.
                    Dim iEnd As Integer = sWX.IndexOf("", iStart + 1)
                    If iEnd < 0 Then iEnd = sWX.Length
                    ' The seven characters after the first marker found from iStart onward become
                    ' the time argument for the decoder.
                    Dim sTime As String = sWX.Substring(sWX.IndexOf("", iStart) + 1, 7)
                    Dim sMetar As String = sWX.Substring(iStart, iEnd - iStart)
                    Return XPWeather.DecodeMETARString(sTime, sMetar)
                Else
                    Return Nothing
                End If
            End If
        Else
            MsgBox("", WX_MSGBOX_STYLE, "")
            gCurWxSource = ""
            gOnUpdatedWeatherSource()
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns an empty string when the file is missing or empty, when the code is not found, or
    ''' when no terminator follows the TAF. It does not show a message or change the source.
    ''' </summary>
    Public Function GetASNTAF(ICAOCode As String) As String
        Dim sTAF As String = ""
        If File.Exists(gASNWeatherFolder & "") Then
            Dim sWX As String = FileIO.FileSystem.ReadAllText(gASNWeatherFolder & "")
            If Not String.IsNullOrEmpty(sWX) Then
                Dim iPos As Integer = sWX.IndexOf(ICAOCode)
                If iPos < 0 Then
                    Return sTAF
                End If
                ' Skips to the second occurrence of the code. If there is only one, iPos becomes
                ' -1 and the next search starts from the beginning of the text.
                iPos = sWX.IndexOf(ICAOCode, iPos + 1)
                Dim iStart As Integer = sWX.IndexOf("" & ICAOCode, iPos + 1)
                Dim iEnd As Integer = sWX.IndexOf("", iStart + 1)
                ' Requires both a start and a terminator after it; a missing terminator gives -1
                ' for iEnd, which fails iStart < iEnd.
                If iStart < iEnd AndAlso iStart > -1 Then
                    sTAF = sWX.Substring(iStart, iEnd - iStart)
                End If
            End If
        End If
        Return sTAF
    End Function

    ''' <summary>
    ''' The code is the text before the first separator and must be at least two characters long.
    ''' Unlike the OPUS and X-Plane readers, there is no upper length limit.
    ''' </summary>
    Public Function GetFSGWeatherStations() As List(Of String)
        Dim lstStations As New List(Of String)
        If File.Exists(gFSGRWFolder & "") Then
            Dim sLines() As String = File.ReadAllLines(gFSGRWFolder & "")
            For Each sLine As String In sLines
                Dim iPos As Integer = sLine.IndexOf("")
                If iPos > 1 Then
                    Dim sICAO As String = sLine.Substring(0, iPos)
                    lstStations.Add(sICAO)
                End If
            Next
            lstStations = lstStations.Distinct.ToList
        End If
        Return lstStations
    End Function

    ''' <summary>
    ''' Uses the first occurrence of the code in the file. Unlike the ASN and OPUS readers, a report
    ''' with no terminator after it returns Nothing instead of running to the end of the text.
    ''' </summary>
    Public Function GetFSGRWeather(ICAOCode As String) As METAR
        Dim oNewMetar As New METAR
        If Not Directory.Exists(gFSGRWFolder) Then
            MsgBox("", WX_MSGBOX_STYLE, "")
            gCurWxSource = ""
            gOnUpdatedWeatherSource()
            Return Nothing
        ElseIf File.Exists(gFSGRWFolder & "") Then
            Dim sWX As String = FileIO.FileSystem.ReadAllText(gFSGRWFolder & "")
            If Not String.IsNullOrEmpty(sWX) Then
                Dim iStart As Integer = sWX.IndexOf(ICAOCode)
                If iStart < 0 Then
                    Return Nothing
                Else
                    Dim iEnd As Integer = sWX.IndexOf("", iStart + 1)
                    If iEnd < 0 Then
                        Return Nothing
                    Else
                        Dim sTime As String = sWX.Substring(sWX.IndexOf("", iStart) + 1, 7)
                        Dim sMetar As String = sWX.Substring(iStart, iEnd - iStart)
                        Return XPWeather.DecodeMETARString(sTime, sMetar)
                    End If
                End If
            Else
                MsgBox("", WX_MSGBOX_STYLE, "")
                gCurWxSource = ""
                gOnUpdatedWeatherSource()
                Return Nothing
            End If
        Else
            MsgBox("", WX_MSGBOX_STYLE, "")
            gCurWxSource = ""
            gOnUpdatedWeatherSource()
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Accepts codes of two to four characters, the text before a separator at positions 2-4.
    ''' </summary>
    Public Function GetOPUSWeatherStations() As List(Of String)
        Dim lstStations As New List(Of String)
        If File.Exists(gOPUSWeatherFolder & "") Then
            Dim sLines() As String = File.ReadAllLines(gOPUSWeatherFolder & "")
            For Each sLine As String In sLines
                Dim iPos As Integer = sLine.IndexOf("")
                If iPos > 1 AndAlso iPos < 5 Then
                    Dim sICAO As String = sLine.Substring(0, iPos)
                    lstStations.Add(sICAO)
                End If
            Next
            lstStations = lstStations.Distinct.ToList
        End If
        Return lstStations
    End Function

    ''' <summary>
    ''' Uses the first occurrence of the code, but only if it looks like a report header.
    ''' </summary>
    Public Function GetOPUSWeather(ICAOCode As String) As METAR
        Dim oNewMetar As New METAR
        If Not Directory.Exists(gOPUSWeatherFolder) Then
            MsgBox("", WX_MSGBOX_STYLE, "")
            gCurWxSource = ""
            gOnUpdatedWeatherSource()
            Return Nothing
        ElseIf File.Exists(gOPUSWeatherFolder & "") Then
            Dim sWX As String = FileIO.FileSystem.ReadAllText(gOPUSWeatherFolder & "")
            If Not String.IsNullOrEmpty(sWX) Then
                Dim iStart As Integer = sWX.IndexOf(ICAOCode)
                If iStart < 0 Then
                    Return Nothing
                Else
                    Dim iEnd As Integer = sWX.IndexOf("", iStart + 1)
                    If iEnd < 0 Then iEnd = sWX.Length
                    Dim sTime As String = sWX.Substring(sWX.IndexOf("", iStart) + 1, 7)
                    ' A match whose time field does not start with four numeric characters (e.g.
                    ' "1250") is not taken as a report header. One more occurrence, searched from
                    ' that report's end, is tried. A second failure returns Nothing.
                    If Not IsNumeric(sTime.Substring(0, 4)) Then
                        iStart = sWX.IndexOf(ICAOCode, iEnd)
                        If iStart < 0 Then
                            Return Nothing
                        End If
                        iEnd = sWX.IndexOf("", iStart + 1)
                        If iEnd < 0 Then iEnd = sWX.Length
                        sTime = sWX.Substring(sWX.IndexOf("", iStart) + 1, 7)
                    End If
                    If Not IsNumeric(sTime.Substring(0, 4)) Then
                        Return Nothing
                    Else
                        Dim sMetar As String = sWX.Substring(iStart, iEnd - iStart)
                        Return XPWeather.DecodeMETARString(sTime, sMetar)
                    End If
                End If
            Else
                MsgBox("", WX_MSGBOX_STYLE, "")
                gCurWxSource = ""
                gOnUpdatedWeatherSource()
                Return Nothing
            End If
        Else
            MsgBox("", WX_MSGBOX_STYLE, "")
            gCurWxSource = ""
            gOnUpdatedWeatherSource()
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Finds the code with its TAF prefix and returns the text up to the next terminator or to the
    ''' end of the file. It returns an empty string when the file is missing, empty or has no match.
    ''' </summary>
    Public Function GetOPUSTAF(ICAOCode As String) As String
        Dim sTAF As String = ""
        If File.Exists(gOPUSWeatherFolder & "") Then
            Dim sWX As String = FileIO.FileSystem.ReadAllText(gOPUSWeatherFolder & "")
            If Not String.IsNullOrEmpty(sWX) Then
                Dim iStart As Integer = sWX.IndexOf("" & ICAOCode)
                If iStart < 0 Then
                    Return sTAF
                End If
                Dim iEnd As Integer = sWX.IndexOf("", iStart + 1)
                If iEnd < 0 Then iEnd = sWX.Length
                sTAF = sWX.Substring(iStart, iEnd - iStart)
            End If
        End If
        Return sTAF
    End Function

    ''' <summary>
    ''' Each matching element that has the required child contributes that child's text as a station
    ''' code. A malformed file makes Load throw, and nothing here catches that.
    ''' </summary>
    Public Function GetREXWeatherStations() As List(Of String)
        Dim lstStations As New List(Of String)
        If File.Exists(gREXWeatherFolder & "") Then
            Dim xDoc As New XmlDocument
            Using fs As Stream = File.OpenRead(gREXWeatherFolder & "")
                xDoc.Load(fs)
            End Using
            If xDoc IsNot Nothing Then
                Return (From xNode As XmlNode In xDoc.GetElementsByTagName("")
                        Where xNode("") IsNot Nothing
                        Select xNode("").InnerText).Distinct.ToList
            Else
                Return lstStations
            End If
        Else
            Return lstStations
        End If
    End Function

    ''' <summary>
    ''' The station match is an exact, case-sensitive comparison of the child text with ICAOCode.
    ''' When the station or its TAF child is absent, the result is an empty string.
    ''' </summary>
    Public Function GetREXTAF(ICAOCode As String) As String
        Dim sTAF As String = ""
        If File.Exists(gREXWeatherFolder & "") Then
            Dim xDoc As New XmlDocument
            Using fs As Stream = File.OpenRead(gREXWeatherFolder & "")
                xDoc.Load(fs)
            End Using
            If xDoc IsNot Nothing Then
                Dim xStation As XmlNode = (From xNode As XmlNode In xDoc.GetElementsByTagName("")
                                           Where xNode("") IsNot Nothing AndAlso xNode("").InnerText = ICAOCode
                                           Select xNode).FirstOrDefault
                If xStation IsNot Nothing Then
                    Dim xTAF As XmlNode = xStation("")
                    If xTAF IsNot Nothing Then
                        sTAF = xTAF.InnerText
                    End If
                End If
            End If
        End If
        Return sTAF
    End Function

    ''' <summary>
    ''' Walks the first matching station's child elements and fills a METAR from them field by
    ''' field. If a non-empty full report string is met, that string is decoded and returned at
    ''' once, and any fields set so far are discarded.
    ''' </summary>
    Public Function GetREXWeather(ICAOCode As String) As METAR
        Dim oMetar As New METAR
        If Not Directory.Exists(gREXWeatherFolder) Then
            MsgBox("", WX_MSGBOX_STYLE, "")
            gCurWxSource = ""
            gOnUpdatedWeatherSource()
            Return Nothing
        ElseIf File.Exists(gREXWeatherFolder & "") Then
            Dim xDoc As New XmlDocument
            Dim oAirport As Airport
            Using fs As Stream = File.OpenRead(gREXWeatherFolder & "")
                xDoc.Load(fs)
            End Using
            ' Looked up before parsing so that wind directions can be converted with the airport's
            ' MagVar; it may be Nothing.
            oAirport = FlightData.GetAirport(ICAOCode, False, True)
            If xDoc IsNot Nothing Then
                Dim xStation As XmlNode = (From xNode As XmlNode In xDoc.GetElementsByTagName("")
                                           Where xNode("") IsNot Nothing AndAlso xNode("").InnerText = ICAOCode
                                           Select xNode).FirstOrDefault
                If xStation IsNot Nothing Then
                    For Each xNode As XmlNode In xStation.ChildNodes
                        Select Case xNode.Name
                            Case ""
                                oMetar.FullString = xNode.InnerText
                                ' The second space-separated token of the full report is passed as
                                ' the time argument to the decoder.
                                Dim sParts() As String = oMetar.FullString.Split(" "c)
                                ' An empty full report does not end the walk; the METAR is then
                                ' built from the separate fields instead.
                                If String.IsNullOrEmpty(oMetar.FullString) Then
                                    Continue For
                                End If
                                Dim dtMetar As DateTime = GenerateMETARDateTimeFromString(sParts(1), Now.Year, Now.Month)
                                Return XPWeather.DecodeMETARString(sParts(1), xNode.InnerText)
                            Case ""
                                oMetar.ICAO = xNode.InnerText
                            Case ""
                            Case ""
                                oMetar.Temperature = CInt(xNode.InnerText)
                            Case ""
                                oMetar.DewPoint = CInt(xNode.InnerText)
                            Case ""
                                If IsNumeric(xNode.InnerText) Then
                                    If oAirport IsNot Nothing Then
                                        ' Converted from true to magnetic by subtracting MagVar,
                                        ' with 360 added. The sum is wrapped into 0-359, e.g. 90
                                        ' with MagVar 10 gives 80.
                                        oMetar.WindDirection = CInt(Val(xNode.InnerText) - oAirport.MagVar + 360) Mod 360
                                    Else
                                        ' Without an airport the direction stays true, and adding
                                        ' 360 before Mod 360 wraps the value into 0-359: 360 gives
                                        ' 0 and -10 gives 350.
                                        oMetar.WindDirection = CInt(Val(xNode.InnerText) + 360) Mod 360
                                    End If
                                    ' Non-numeric text is kept only as WindDirStr, and
                                    ' WindDirection keeps its default.
                                    oMetar.WindDirStr = oMetar.WindDirection.ToString
                                Else
                                    oMetar.WindDirStr = xNode.InnerText
                                End If
                            Case ""
                                oMetar.WindSpeedKts = CInt(xNode.InnerText)
                            Case ""
                                oMetar.WindGustKts = CInt(xNode.InnerText)
                            Case ""
                                oMetar.VisibilitySM = xNode.InnerText
                            Case ""
                                ' A value above 500 is read as hectopascals; anything else is read
                                ' as inches of mercury. For example, 1013 gives an Altimeter of
                                ' 1013 * 0.0295301 = 29.91, and 29.92 gives a QNH of 29.92 /
                                ' 0.0295301 = 1013. Text that fails to parse leaves 0, so both
                                ' fields become 0.
                                Dim fPressure As Single
                                Single.TryParse(xNode.InnerText, fPressure)
                                If fPressure > 500 Then
                                    oMetar.QNH = CSng(Math.Round(fPressure, 0))
                                    oMetar.Altimeter = CSng(Math.Round(oMetar.QNH * 0.0295301, 2))
                                Else
                                    oMetar.Altimeter = CSng(Math.Round(fPressure, 2))
                                    oMetar.QNH = CSng(Math.Round(oMetar.Altimeter / 0.0295301, 0))
                                End If
                            Case "", "", "", "", ""
                                ' The cloud base is the text before a separator, and the coverage
                                ' is the three characters right after it.
                                Dim sBase As String = xNode.InnerText.Substring(0, xNode.InnerText.IndexOf(""))
                                Dim sCoverage As String = xNode.InnerText.Substring(xNode.InnerText.IndexOf("") + 1, 3)
                                Select Case sCoverage
                                    Case "", ""
                                        ' A clear-type layer sets CLR only while no deck has been
                                        ' added, so it cannot override earlier clouds. It adds no
                                        ' deck itself. Otherwise SkyCondition ends as the coverage
                                        ' of the last cloud layer listed.
                                        If oMetar.CloudDecks.Count = 0 Then
                                            oMetar.SkyCondition = SkyCondition.CLR
                                        End If
                                    Case ""
                                        oMetar.SkyCondition = SkyCondition.MCLR
                                        oMetar.CloudDecks.Add(New CloudDeck With {.BaseInFeet = CInt(sBase), .CloudCoverage = SkyCondition.MCLR})
                                    Case ""
                                        oMetar.SkyCondition = SkyCondition.FEW
                                        oMetar.CloudDecks.Add(New CloudDeck With {.BaseInFeet = CInt(sBase), .CloudCoverage = SkyCondition.FEW})
                                    Case ""
                                        oMetar.SkyCondition = SkyCondition.BKN
                                        oMetar.CloudDecks.Add(New CloudDeck With {.BaseInFeet = CInt(sBase), .CloudCoverage = SkyCondition.BKN})
                                    Case ""
                                        oMetar.SkyCondition = SkyCondition.SCT
                                        oMetar.CloudDecks.Add(New CloudDeck With {.BaseInFeet = CInt(sBase), .CloudCoverage = SkyCondition.SCT})
                                    Case ""
                                        oMetar.SkyCondition = SkyCondition.OVC
                                        oMetar.CloudDecks.Add(New CloudDeck With {.BaseInFeet = CInt(sBase), .CloudCoverage = SkyCondition.OVC})
                                    Case "", ""
                                        oMetar.SkyCondition = SkyCondition.CAVOK
                                        oMetar.CloudDecks.Add(New CloudDeck With {.BaseInFeet = CInt(sBase), .CloudCoverage = SkyCondition.CAVOK})
                                End Select
                        End Select
                    Next
                    Return oMetar
                Else
                    Return Nothing
                End If
            Else
                MsgBox("", WX_MSGBOX_STYLE, "")
                gCurWxSource = ""
                gOnUpdatedWeatherSource()
                Return Nothing
            End If
        Else
            MsgBox("", WX_MSGBOX_STYLE, "")
            gCurWxSource = ""
            gOnUpdatedWeatherSource()
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The configured path is used as one fixed file if that file exists. Otherwise the matching
    ''' file that sorts last by name in the folder is used.
    ''' </summary>
    Public Function GetXPlaneWeatherStations() As List(Of String)
        Dim lstStations As New List(Of String)
        Dim sFile As String = Nothing
        If File.Exists(gXplaneRootWXFolder & "") Then
            sFile = gXplaneRootWXFolder & ""
        ElseIf Directory.Exists(gXplaneRootWXFolder) Then
            Dim sFiles() As String = Directory.GetFiles(gXplaneRootWXFolder)
            If sFiles.Any(Function(sName) sName.ToUpper().Contains("")) Then
                sFile = (From sName In sFiles
                         Order By sName
                         Where sName.ToUpper().Contains("")
                         Select sName).LastOrDefault
            End If
        End If
        If Not String.IsNullOrEmpty(sFile) Then
            Dim sLines() As String = File.ReadAllLines(sFile)
            For Each sLine As String In sLines
                Dim iPos As Integer = sLine.IndexOf("")
                If iPos > 1 AndAlso iPos < 5 Then
                    Dim sICAO As String = sLine.Substring(0, iPos)
                    lstStations.Add(sICAO)
                End If
            Next
            lstStations = lstStations.Distinct.ToList
        End If
        Return lstStations
    End Function

    ''' <summary>
    ''' If the sim is not connected and the source is not already the fallback value, it switches to
    ''' that source and returns Nothing. If it is already that value, execution carries on, so the
    ''' X-Plane file can still be read.
    ''' </summary>
    Public Function GetSimWeather(ICAOCode As String) As METAR
        If gSim Is Nothing OrElse Not gSim.IsConnected Then
            If gCurWxSource <> "" Then
                MsgBox("", WX_MSGBOX_STYLE, "")
                gCurWxSource = ""
                gOnUpdatedWeatherSource()
                Return Nothing
            End If
        End If
        Dim oMetar As New METAR
        If IsSIMXPlane Then
            Dim sWXFolder As String = gXplaneRootWXFolder
            Dim sFile As String = ""
            If Not Directory.Exists(sWXFolder) Then
                Return Nothing
            Else
                ' When the folder name matches, a file is picked from the folder: names with the
                ' wanted extension are preferred, and otherwise any matching name is used. In each
                ' case the file that sorts last by name is taken. Any other folder uses a fixed
                ' file name inside it.
                If sWXFolder.ToLower().Contains("") Then
                    Dim sFiles() As String = Directory.GetFiles(sWXFolder)
                    If sFiles.Any(Function(sName) sName.ToUpper().Contains("") AndAlso sName.ToLower().EndsWith("")) Then
                        sFile = (From sName In sFiles
                                 Order By sName
                                 Where sName.ToUpper().Contains("") AndAlso sName.ToLower().EndsWith("")
                                 Select sName).LastOrDefault
                    Else
                        sFile = (From sName In sFiles
                                 Order By sName
                                 Where sName.ToUpper().Contains("")
                                 Select sName).LastOrDefault
                    End If
                Else
                    sFile = sWXFolder & ""
                End If
                If File.Exists(sFile) Then
                    Dim sWX As String = FileIO.FileSystem.ReadAllText(sFile)
                    If Not String.IsNullOrEmpty(sWX) Then
                        ' Unlike the other readers, this one takes the last occurrence of the code
                        ' in the file.
                        Dim iStart As Integer = sWX.LastIndexOf(ICAOCode)
                        If iStart < 0 Then
                            Return Nothing
                        Else
                            ' The terminator search starts at iStart itself rather than iStart +
                            ' 1; the report runs to the end of the file when none is found.
                            Dim iEnd As Integer = sWX.IndexOf("", iStart)
                            If iEnd < 0 Then iEnd = sWX.Length
                            Dim sMetar As String = sWX.Substring(iStart, iEnd - iStart)
                            Return XPWeather.DecodeMETARString(sWX.Substring(sWX.IndexOf("", iStart) + 1, 7), sMetar)
                        End If
                    Else
                        MsgBox("", WX_MSGBOX_STYLE, "")
                        gCurWxSource = ""
                        gOnUpdatedWeatherSource()
                        Return Nothing
                    End If
                Else
                    MsgBox("", WX_MSGBOX_STYLE, "")
                    gCurWxSource = ""
                    gOnUpdatedWeatherSource()
                    Return Nothing
                End If
            End If
        Else
            ' The FSUIPC branch has three fallbacks. It first tries the weather at the airport's
            ' position, then global weather, then the METAR text at the location. Each later step
            ' is reached only when the one before it throws.
            Try
                If Not IsConnectedToSim Then
                    Return Nothing
                End If
                If FSUIPCConnection.WeatherServices IsNot Nothing Then
                    Dim oAirport As Airport = FlightData.GetAirport(ICAOCode, False, True)
                    If oAirport IsNot Nothing Then
                        gWXServices = FSUIPCConnection.WeatherServices
                        Try
                            gWX = gWXServices.GetWeatherAtLocation(oAirport.Position.Latitude.Value, oAirport.Position.Longitude.Value)
                            ' If weather at the position comes back as Nothing without throwing,
                            ' no fallback is tried and the method ends with Nothing.
                            If gWX IsNot Nothing Then
                                oMetar.InitFromSimWX(gWX, ICAOCode)
                                Return oMetar
                            End If
                        Catch exLocation As Exception
                            Try
                                gWX = gWXServices.GetGlobalWeather()
                                If gWX IsNot Nothing Then
                                    oMetar.InitFromSimWX(gWX, ICAOCode)
                                    Return oMetar
                                End If
                            Catch exGlobal As Exception
                                Dim sMetar As String = gWXServices.GetMetarAtLocation(ICAOCode)
                                If Not String.IsNullOrEmpty(sMetar) Then
                                    Return XPWeather.DecodeMETARString("", sMetar)
                                End If
                            End Try
                        End Try
                    End If
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Asks the simulator for the active runways of ICAOCode through the offset block at
    ''' &amp;HD000. Returns an empty list when not connected, when no reply comes within two
    ''' seconds or when the reply is for another airport. Otherwise it returns four entries: two
    ''' takeoff runways, then two landing runways.
    ''' </summary>
    Public Shared Function GetActiveRunways(ICAOCode As String) As List(Of String)
        If Not IsConnectedToSim Then
            Return New List(Of String)
        End If
        Dim lstRunways As New List(Of String)
        Dim sReplyICAO As String = ""
        ' The airport code is set before the request code, and both go out together in the next
        ' Process call.
        gRunwayRequestICAO.Value = ICAOCode
        gRunwayRequest.Value = CInt(mRunwayRequestCode)
        FSUIPCConnection.Process("")
        ' The stamp read right after the request is sent is the baseline. The loop ends when the
        ' stamp changes, or after two seconds without a new reply.
        Dim iStamp As UInteger = gRunwayReplyStamp.Value
        Dim iNewStamp As UInteger = iStamp
        Dim dtGiveUp As Date = Now.AddSeconds(2)
        While iNewStamp = iStamp AndAlso Now < dtGiveUp
            FSUIPCConnection.Process("")
            iNewStamp = gRunwayReplyStamp.Value
            sReplyICAO = gRunwayReplyICAO.Value
            Dim bTakeoff() As Byte = gRunwaysTakeoff.Value
            Dim bLanding() As Byte = gRunwaysLanding.Value
            ' Sleeps 10 ms only while no new stamp has arrived, so the two-second wait allows at
            ' most about 200 polls, and fewer once Process time is added.
            If iNewStamp = iStamp Then Threading.Thread.Sleep(10)
        End While
        ' Clears the request word once a reply has come in or the wait is given up. The reset goes
        ' out in its own Process call.
        gRunwayRequest.Value = 0
        FSUIPCConnection.Process("")
        ' A reply for a different airport gives an empty list, even though the stamp changed. So
        ' does no reply, since the airport read back is then the one the request wrote.
        If iNewStamp <> iStamp AndAlso sReplyICAO = ICAOCode Then
            ' Each pair is (number, designator). A pair whose number is zero adds Nothing, so the
            ' list still has four entries but some may be Nothing.
            lstRunways.Add(GetRunwayName(gRunwaysTakeoff.Value(0), gRunwaysTakeoff.Value(1)))
            lstRunways.Add(GetRunwayName(gRunwaysTakeoff.Value(2), gRunwaysTakeoff.Value(3)))
            lstRunways.Add(GetRunwayName(gRunwaysLanding.Value(0), gRunwaysLanding.Value(1)))
            lstRunways.Add(GetRunwayName(gRunwaysLanding.Value(2), gRunwaysLanding.Value(3)))
        End If
        Return lstRunways
    End Function

    ''' <summary>
    ''' For example, (9, 2) gives "09R". A designator outside 1-4 adds no letter, and a number of 0
    ''' gives "00", which the check below turns into Nothing.
    ''' </summary>
    Private Shared Function GetRunwayName(runwayNumber As Integer, runwayDesignator As Integer) As String
        ' Two digits, as the airport's runways are named ("01R").
        Dim sRunway As String = runwayNumber.ToString("00")
        If CDbl(sRunway) = 0 Then
            Return Nothing
        End If
        Select Case runwayDesignator
            Case 1
                sRunway &= "L"
            Case 2
                sRunway &= "R"
            Case 3
                sRunway &= "C"
            Case 4
                sRunway &= "W"
        End Select
        Return sRunway
    End Function

End Class
