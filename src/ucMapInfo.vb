' Shows details of the selected map object (an airport, VOR, NDB, fix, procedure leg or
' flight-plan waypoint), or an airport's METAR weather, in the group box gbInfo and its three
' labels lblLeft, lblRight and lblRightBot. Connect subscribes to the global info-object change
' event and to the weather events, and Disconnect removes them again. UpdateInfoObject draws
' object details and the public DisplayWeather draws weather. Each sets the DisplayMETAR and
' UpdateInfoPanel flags so that later weather events redraw the view last chosen. Label writes go
' through helpers that use Control.Invoke when called off the UI thread, and two busy flags stop a
' redraw from re-entering itself.
Imports System.Threading
Imports P2A2021.modP2ADataGlobal
Imports P2A2021.modSimGlobal

Public Class ucMapInfo

    ''' <summary>
    ''' Set in Load and used only by UIAction; it stays Nothing until the control has loaded.
    ''' </summary>
    Property SynchContext As WindowsFormsSynchronizationContext

    ''' <summary>
    ''' Send runs the action on the captured UI context and blocks until it finishes; if called
    ''' before Load has set SynchContext, the Nothing reference throws.
    ''' </summary>
    Public Sub UIAction(Of T As Control)(ByVal control As T, Action As Action(Of Control))
        SynchContext.Send(Sub() Action(control), Nothing)
    End Sub
    Private Sub ucMapInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Load runs on the UI thread, so Current here is that thread's Windows Forms context.
        SynchContext = SynchronizationContext.Current
    End Sub

#Region "Property Change Invokers"

    ''' <summary>
    ''' Off the UI thread this re-calls itself through Invoke, blocking the caller; on the UI thread
    ''' the second call sees InvokeRequired False and writes the text.
    ''' </summary>
    Private Sub SetCtlText(Ctl As Control, txt As String)
        If Ctl.InvokeRequired Then
            Ctl.Invoke(New SetCtlTextCallBack(AddressOf SetCtlText), Ctl, txt)
        Else
            Ctl.Text = txt
        End If
    End Sub
    ''' <summary>
    ''' Pos picks the target: "" sets Text, "0" sets RightText, "1" sets LeftText, and any other
    ''' value writes nothing.
    ''' </summary>
    Private Sub SetDisplay2ColumnText(Ctl As Display2Column, txt As String, Pos As String)
        If Ctl.InvokeRequired Then
            Ctl.Invoke(New SetDisplayColumnTextCallBack(AddressOf SetDisplay2ColumnText), Ctl, txt, Pos)
        Else
            Select Case Pos
                Case ""
                    Ctl.Text = txt
                Case "0"
                    Ctl.RightText = txt
                Case "1"
                    Ctl.LeftText = txt
            End Select
        End If
    End Sub
    Private Sub SetLblText(lbl As Label, txt As String)
        If lbl.InvokeRequired Then
            lbl.Invoke(New SetLblTextCallBack(AddressOf SetLblText), lbl, txt)
        Else
            lbl.Text = txt
        End If
    End Sub
    Private Sub SetLblTextColor(lbl As Label, Clr As Color)
        If lbl.InvokeRequired Then
            lbl.Invoke(New SetLblTextColorCallBack(AddressOf SetLblTextColor), lbl, Clr)
        Else
            lbl.ForeColor = Clr
        End If
    End Sub

    ''' <summary>
    ''' Control.Invoke takes a Delegate, so each helper needs a delegate type whose signature
    ''' matches its own for re-calling itself.
    ''' </summary>
    Private Delegate Sub SetCtlTextCallBack(Ctl As Control, txt As String)
    Private Delegate Sub SetLblTextCallBack(lbl As Label, txt As String)
    Private Delegate Sub SetLblTextColorCallBack(lbl As Label, Clr As Color)
    Private Delegate Sub SetDisplayColumnTextCallBack(Ctl As Display2Column, txt As String, Pos As String)
#End Region

    ''' <summary>
    ''' Waypoints of type VOR, NDB or Airport are swapped for the database record found by
    ''' identifier; other waypoint types and non-waypoints are stored unchanged. Setting this does
    ''' not redraw; UpdateInfoObject does.
    ''' </summary>
    Public Property InfoObject
        Get
            Return mInfoObject
        End Get
        Set(value)
            If TypeOf value Is FPWpt Then
                Dim wpt As FPWpt = CType(value, FPWpt)
                Select Case wpt.Type
                    Case FPWaypointType.VOR
                        mInfoObject = FlightData.GetVOR(wpt.Identifier, "")
                    Case FPWaypointType.NDB
                        mInfoObject = FlightData.GetNDB(wpt.Identifier, "")
                    Case FPWaypointType.Airport
                        mInfoObject = FlightData.GetAirport(wpt.Identifier, True, True)
                    Case Else
                        mInfoObject = value
                End Select
            Else
                mInfoObject = value
            End If
        End Set
    End Property
    Dim mInfoObject
    ''' <summary>
    ''' Info mode flag: UpdateInfoObject sets it True and public DisplayWeather sets it False, so at
    ''' most one of this and DisplayMETAR is True.
    ''' </summary>
    Dim UpdateInfoPanel As Boolean
    Dim DisplayMETAR As Boolean

    ''' <summary>
    ''' AddHandler adds a subscription each time, so a second Connect without Disconnect would make
    ''' every event run its handler twice.
    ''' </summary>
    Sub Connect()
        AddHandler gInfoObjectChanged, AddressOf InfoObjectChanged
        AddHandler XPWeather.WeatherChanged, AddressOf mp_DisplayWeatherChanged
        AddHandler XPWeather.WeatherRefreshed, AddressOf WeatherRefreshed

    End Sub
    Sub Disconnect()
        RemoveHandler XPWeather.WeatherRefreshed, AddressOf WeatherRefreshed
        RemoveHandler gInfoObjectChanged, AddressOf InfoObjectChanged
        RemoveHandler XPWeather.WeatherChanged, AddressOf mp_DisplayWeatherChanged
    End Sub

    ''' <summary>
    ''' Only stores the new object, which passes through the waypoint lookup in the setter; the
    ''' panel is not redrawn here.
    ''' </summary>
    Private Sub InfoObjectChanged(Obj As Object)
        InfoObject = Obj
    End Sub
    ''' <summary>
    ''' Only airports react. In weather mode the new METAR is drawn; in info mode DisplayInfo runs
    ''' with UpdateSetup True so the active runways are picked again.
    ''' </summary>
    Private Sub mp_DisplayWeatherChanged(NewW As METAR)
        If TypeOf InfoObject Is Airport Then
            Dim Apt As Airport = TryCast(InfoObject, Airport)
            If DisplayMETAR Then
                DisplayWeather(Apt, NewW)
            ElseIf UpdateInfoPanel Then
                DisplayInfo(Apt, True)
            End If
        End If

    End Sub

    Private Sub WeatherRefreshed()
        ' With nothing stored, falls back to the global object, writing the field directly so the
        ' setter's waypoint lookup is skipped.
        If IsNothing(InfoObject) Then
            If gInfoObject IsNot Nothing Then
                mInfoObject = gInfoObject
            End If
        End If
        If TypeOf InfoObject Is Airport Then
            Dim Apt As Airport = TryCast(InfoObject, Airport)
            ' Weather is fetched by ICAO code, but drawn only in weather mode and only when a
            ' METAR came back.
            Dim Wx As METAR = XPWeather.GetWeather(Apt.ICAO_Code, False)
            If Wx IsNot Nothing AndAlso DisplayMETAR Then DisplayWeather(Apt, Wx)
        End If
    End Sub

#Region "Label Left Right Fields"

    ''' <summary>
    ''' The left colour maps to lblLeft, while RightTextColor below maps to lblRightBot, not
    ''' lblRight.
    ''' </summary>
    Public Property LeftTextColor As Color
        Get
            Return lblLeft.ForeColor
        End Get
        Set(value As Color)
            lblLeft.ForeColor = value
        End Set
    End Property


    Public Property RightTextColor As Color
        Get
            Return lblRightBot.ForeColor
        End Get
        Set(value As Color)
            lblRightBot.ForeColor = value
        End Set
    End Property

#End Region
    Private Sub ucMapInfo_DisplayOnMap()
    End Sub
    Dim mInfoPanelUpdateRunning As Boolean
    ''' <summary>
    ''' Draws name, elevation and magnetic variation on the left, the runway lists on the right,
    ''' warnings in the caption, and distance and bearing bottom right. The flag makes a nested call
    ''' return at once, and the Finally clears it again.
    ''' </summary>
    Private Sub DisplayInfo(ByVal Apt As Airport, ByVal UpdateSetup As Boolean)
        If mInfoPanelUpdateRunning Then Exit Sub
        Try
            mInfoPanelUpdateRunning = True
            lblLeft.Text = ""
            lblRightBot.Text = ""
            Dim sbText = New System.Text.StringBuilder()
            Dim arptname = ScrubString(Apt.Name)
            ' Math.Min keeps Substring in range: a 30-character name shows its first 22
            ' characters, and an 8-character name shows all 8.
            sbText.AppendLine(arptname.Substring(0, Math.Min(arptname.Length, 22)))
            sbText.AppendLine("Elev:" & Apt.ElevationFt & "ft ")
            If Apt.MagVar IsNot Nothing Then
                sbText.AppendLine("Mag Var:" & Math.Round(Apt.MagVar.Value))
            End If
            SetLblText(lblLeft, sbText.ToString)
            sbText.Clear()
            ' Active runways are chosen again when asked to, or when both lists are empty, so a
            ' first display has runways to list.
            If UpdateSetup OrElse (Apt.ArrivalRunways.Count = 0 AndAlso Apt.DepartureRunways.Count = 0) Then
                Apt.SetActiveRunways(False)
            End If
            ' A missing active runway counts as passing; lblRight turns red only if an active
            ' runway exists and fails the wind or length check.
            If (Apt.ActiveDepartureRunway Is Nothing OrElse Apt.ActiveDepartureRunway.WithinWindAndMinLengthLimits) AndAlso (Apt.ActiveArrivalRunway Is Nothing OrElse Apt.ActiveArrivalRunway.WithinWindAndMinLengthLimits) Then
                SetLblTextColor(lblRight, Color.White)
            Else
                SetLblTextColor(lblRight, Color.Red)
            End If

            ' Names are joined with commas: arrivals 27L and 27R with departure 28 give
            ' "Ldg:27L,27R" then "Dep:28". When only one list has entries, that single line is
            ' shown without a line break.
            If Apt.ArrivalRunways.Count > 0 AndAlso Apt.DepartureRunways.Count > 0 Then
                Dim sb As String = "Ldg:" & Apt.ArrivalRunways(0).Name
                For ARw = 1 To Apt.ArrivalRunways.Count - 1
                    sb &= "," & Apt.ArrivalRunways(ARw).Name
                Next
                sbText.AppendLine(sb)
                sb = "Dep:" & Apt.DepartureRunways(0).Name
                For DRw = 1 To Apt.DepartureRunways.Count - 1
                    sb &= "," & Apt.DepartureRunways(DRw).Name
                Next
                sbText.AppendLine(sb)
                SetLblText(lblRight, sbText.ToString)
            ElseIf Apt.ArrivalRunways.Count > 0 Then
                Dim sb As String = "Ldg:" & Apt.ArrivalRunways(0).Name
                For ARw = 1 To Apt.ArrivalRunways.Count - 1
                    sb &= "," & Apt.ArrivalRunways(ARw).Name
                Next
                SetLblText(lblRight, sb)
            ElseIf Apt.DepartureRunways.Count > 0 Then
                Dim sb As String = "Dep:" & Apt.DepartureRunways(0).Name
                For DRw = 1 To Apt.DepartureRunways.Count - 1
                    sb &= "," & Apt.DepartureRunways(DRw).Name
                Next
                SetLblText(lblRight, sb)
            Else
                Dim sb As String = "No Runways available."
                SetLblText(lblRight, sb)
            End If
            ' The caption warnings come from global flags, not from Apt; a wind limit takes
            ' precedence over a runway-length failure.
            If gAcftMaxCrosswindExceeded OrElse gAcftMaxTailwindExceeded Then
                SetCtlText(gbInfo, Apt.ICAO_Code & "-! Wind Limit !-")
                gbInfo.ForeColor = Color.Red
            ElseIf gMinRunwayLengthFailed Then
                SetCtlText(gbInfo, Apt.ICAO_Code & "-! Rwy Length Fail !-")
                gbInfo.ForeColor = Color.Red
            Else
                SetCtlText(gbInfo, Apt.ICAO_Code)
                gbInfo.ForeColor = Color.White
            End If
            sbText.Clear()
            If gSim IsNot Nothing AndAlso gAcft IsNot Nothing Then
                ' The airport's default member, given the aircraft position, supplies the value
                ' shown as DME, rounded to one decimal.
                sbText.Append("DME:" & Math.Round(Apt(gAcft.Position), 1) & "NM ")
                sbText.Append("Brg:" & gAcft.getBearingToAirport(Apt) & Chr(176))
                lblRightBot.Text = sbText.ToString
            End If
        Catch ex As Exception

        Finally
            ' Runs even when an exception was swallowed, so a failed draw cannot leave later calls
            ' blocked.
            mInfoPanelUpdateRunning = False
        End Try
    End Sub
    ''' <summary>
    ''' Obj is late bound. Position is read from FPWpt or from any type that has a property named
    ''' Position, matched ignoring case. Nothing clears the label; an object without a position, or
    ''' no sim or aircraft, leaves the label unchanged.
    ''' </summary>
    Sub UpdateDistanceAndBearing(Obj)
        If Obj Is Nothing Then
            SetLblText(lblRightBot, "")
            Exit Sub
        End If

        Dim tp As GeoPoint = Nothing
        If TypeOf Obj Is FPWpt Then
            tp = Obj.Position
        ElseIf ComponentModel.TypeDescriptor.GetProperties(Obj.GetType).Find("Position", True) IsNot Nothing Then
            tp = Obj.Position
        End If
        If tp IsNot Nothing AndAlso gSim IsNot Nothing AndAlso gAcft IsNot Nothing Then
            Dim sbDist = New System.Text.StringBuilder()
            sbDist.Append("DME:" & Math.Round(gAcft(tp), 1) & "NM ")
            sbDist.Append("Brg:" & gAcft.GetBearingToFix(tp) & Chr(176))
            SetLblText(lblRightBot, sbDist.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Switches to info mode and draws the stored object. Waypoints are resolved again here: runway
    ''' and airport waypoints become their airport, and VOR, NDB and fix waypoints become the
    ''' database entry of that identifier nearest the waypoint's position.
    ''' </summary>
    Sub UpdateInfoObject(Optional UpdateAirportSetup As Boolean = False)
        DisplayMETAR = False
        UpdateInfoPanel = True
        Dim CurObj = mInfoObject
        If CurObj Is Nothing Then
            ' Hiding sets Visible directly, while showing goes through UIAction, which needs the
            ' context captured at Load.
            gbInfo.Visible = False
        Else
            If Not gbInfo.Visible Then UIAction(Of GroupBox)(gbInfo, (Sub(Ctrl) Ctrl.Show()))
            Dim sbText = New System.Text.StringBuilder()
            Dim DispObj As Object
            If TypeOf CurObj Is FPWpt Then
                Dim Wpt As FPWpt = CType(CurObj, FPWpt)
                Select Case Wpt.Type
                    Case FPWaypointType.Runway, FPWaypointType.Airport
                        DispObj = FlightData.GetAirport(Wpt.Identifier, True, True)
                    Case FPWaypointType.VOR
                        DispObj = FlightData.GetNearestVOR(Wpt.Identifier, Wpt.Position)
                    Case FPWaypointType.NDB
                        DispObj = FlightData.GetNearestNDB(Wpt.Identifier, Wpt.Position)
                    Case FPWaypointType.NavFix
                        DispObj = FlightData.GetNearestNavFix(Wpt.Identifier, Wpt.Position)
                    Case Else
                        DispObj = CurObj
                End Select
            Else
                DispObj = CurObj
            End If
            ' Select Case True runs the first Case whose type test is True. A type matching none
            ' of them leaves whatever the labels showed before.
            Select Case True
                Case TypeOf DispObj Is Airport
                    Dim tApt As Airport = CType(DispObj, Airport)
                    ' Airports get DisplayInfo, which picks active runways again only when
                    ' UpdateAirportSetup is True or no runways are listed.
                    DisplayInfo(tApt, UpdateAirportSetup)
                Case TypeOf DispObj Is VOR
                    Dim tVOR As VOR = CType(DispObj, VOR)
                    SetCtlText(gbInfo, "VOR: " & tVOR.Identifier)
                    sbText.AppendLine(ScrubString(tVOR.Name))
                    sbText.AppendLine("Freq:" & tVOR.Frequency)
                    sbText.AppendLine("Var:" & tVOR.MagVar)
                    SetLblText(lblLeft, sbText.ToString)
                    sbText.Clear()
                    sbText.AppendLine("Lat:" & Math.Round(tVOR.Position_Latitude, 3) & ",Long:" & Math.Round(tVOR.Position_Longitude, 3))
                    SetLblText(lblRight, sbText.ToString)
                    sbText.Clear()
                    If gSim IsNot Nothing AndAlso gAcft IsNot Nothing Then
                        ' The VOR distance uses the aircraft's default member with the position,
                        ' while the other branches call GetDistanceToGeoPoint.
                        sbText.Append("DME:" & Math.Round(gAcft(tVOR.Position), 1) & "NM ")
                        sbText.Append("Brg:" & gAcft.GetBearingToFix(tVOR.Position) & Chr(176))
                        SetLblText(lblRightBot, sbText.ToString)
                    End If
                Case TypeOf DispObj Is NDB
                    Dim tNDB As NDB = CType(DispObj, NDB)
                    SetCtlText(gbInfo, "NDB: " & tNDB.Identifier)
                    sbText.AppendLine(ScrubString(tNDB.Name))
                    sbText.AppendLine("Freq:" & tNDB.Frequency)
                    SetLblText(lblLeft, sbText.ToString)
                    sbText.Clear()
                    sbText.Append("Lat:" & Math.Round(tNDB.Position_Latitude, 3) & ",Long:" & Math.Round(tNDB.Position_Longitude, 3))
                    SetLblText(lblRight, sbText.ToString)
                    sbText.Clear()
                    If gSim IsNot Nothing AndAlso gAcft IsNot Nothing Then
                        sbText.Append("DME:" & Math.Round(gAcft.GetDistanceToGeoPoint(tNDB.Position), 1) & "NM ")
                        sbText.Append("Brg:" & gAcft.GetBearingToFix(tNDB.Position) & Chr(176))
                        SetLblText(lblRightBot, sbText.ToString)
                    End If
                Case TypeOf DispObj Is NavFix
                    Dim tFix As NavFix = CType(DispObj, NavFix)
                    SetCtlText(gbInfo, "Fix: " & tFix.Identifier)
                    ' Fixes have no name or frequency, so their coordinates go to lblLeft and
                    ' lblRight keeps its previous text.
                    SetLblText(lblLeft, "Lat:" & Math.Round(tFix.Position.Latitude.Value, 3) & ",Long:" & Math.Round(tFix.Position.Longitude.Value, 3))
                    sbText.Clear()
                    If gSim IsNot Nothing AndAlso gAcft IsNot Nothing Then
                        sbText.Append("DME:" & Math.Round(gAcft.GetDistanceToGeoPoint(tFix.Position), 1) & "NM ")
                        sbText.Append("Brg:" & gAcft.GetBearingToFix(tFix.Position) & Chr(176))
                        SetLblText(lblRightBot, sbText.ToString)
                    End If
                Case TypeOf DispObj Is TERP_Leg
                    Dim tLeg As TERP_Leg = CType(DispObj, TERP_Leg)
                    SetCtlText(gbInfo, "Fix: " & tLeg.Identifier)
                    sbText.AppendLine("Altitude:" & tLeg.FirstAltitude)
                    sbText.AppendLine("Speed:" & tLeg.FirstSpeed)
                    SetLblText(lblLeft, sbText.ToString)
                    sbText.Clear()
                    sbText.AppendLine("Lat:" & Math.Round(tLeg.Position.Latitude.Value, 3) & ",Long:" & Math.Round(tLeg.Position.Longitude.Value, 3))
                    SetLblText(lblRight, sbText.ToString)
                    sbText.Clear()
                    If gSim IsNot Nothing AndAlso gAcft IsNot Nothing Then
                        sbText.Append("DME:" & Math.Round(gAcft.GetDistanceToGeoPoint(tLeg.Position), 1) & "NM ")
                        sbText.Append("Brg:" & gAcft.GetBearingToFix(tLeg.Position) & Chr(176))
                        SetLblText(lblRightBot, sbText.ToString)
                    End If
                ' Reached only for waypoint types the lookup above passes through unchanged,
                ' showing the waypoint's own target altitude and speed.
                Case TypeOf DispObj Is FPWpt
                    Dim tWpt As FPWpt = CType(DispObj, FPWpt)
                    SetCtlText(gbInfo, "Fix: " & tWpt.Identifier)
                    sbText.AppendLine("Altitude:" & tWpt.TargetAltitude)
                    sbText.AppendLine("Speed:" & tWpt.TargetSpeed)
                    SetLblText(lblLeft, sbText.ToString)
                    sbText.Clear()
                    sbText.Append("Lat:" & Math.Round(tWpt.Position.Latitude.Value, 3) & ",Long:" & Math.Round(tWpt.Position.Longitude.Value, 3))
                    SetLblText(lblRight, sbText.ToString)
                    sbText.Clear()
                    If gSim IsNot Nothing AndAlso gAcft IsNot Nothing Then
                        sbText.Append("DME:" & Math.Round(gAcft.GetDistanceToGeoPoint(tWpt.Position), 1) & "NM ")
                        sbText.Append("Brg:" & gAcft.GetBearingToFix(tWpt.Position) & Chr(176))
                        SetLblText(lblRightBot, sbText.ToString)
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Returns early if a draw is already running. A missing airport leaves through the Finally,
    ''' which still clears the flag. A Nothing METAR, or one with an empty FullString, ends in the
    ''' "No Wx Info" text below.
    ''' </summary>
    Private Sub DisplayWeather(Apt As Airport, Wx As METAR)
        If mDisplayWeatherRunning Then Exit Sub
        Try
            mDisplayWeatherRunning = True
            If Apt Is Nothing Then Exit Sub
            If Wx IsNot Nothing Then
                If Wx.FullString <> "" Then
                    ' The caption reads "Wx@" plus ICAO code, then the observation date and the
                    ' HHmm time, both converted to UTC.
                    SetCtlText(gbInfo, "Wx@" & Apt.ICAO_Code & "/" & Wx.ObservationTime.ToUniversalTime.ToShortDateString & "/" & String.Format("{0:HHmm z}", Wx.ObservationTime.ToUniversalTime))

                    Dim sbText = New System.Text.StringBuilder()

                    ' Converting the enum to text yields its name, e.g. CLR, which the next
                    ' checks turn into "Clear" or "CAVOK".
                    If CStr(Wx.SkyCondition) <> "" Then
                        sbText.Append("Sky: ")
                        If Wx.SkyCondition = SkyCondition.CLR Then
                            sbText.Append("Clear")
                        ElseIf Wx.SkyCondition = SkyCondition.CAVOK Then
                            sbText.Append("CAVOK")
                        ElseIf Wx.CloudDecks.Count = 1 Then
                            Dim dd As CloudDeck = Wx.CloudDecks(0)
                            If dd.BaseInFeet > 0 Then sbText.Append("@" & dd.BaseInFeet & "ft. ")
                            ' The coverage value is turned into a name using the type of the
                            ' SkyCondition enum.
                            sbText.Append(System.Enum.GetName(Apt.CurrentWeather.SkyCondition.GetType, dd.CloudCoverage) & " Cover ")
                        Else
                            For Each dd In Wx.CloudDecks
                                sbText.Append("@" & dd.BaseInFeet & "ft " & System.Enum.GetName(Wx.SkyCondition.GetType, dd.CloudCoverage))
                            Next
                        End If
                        sbText.AppendLine()
                    End If
                    If Wx.Precipitation <> "" Then
                        sbText.AppendLine("Precip:" & Wx.Precipitation)
                    Else
                        sbText.AppendLine("Clear of Significant Precip.")
                    End If
                    sbText.Append("T:" & Wx.Temperature)
                    sbText.Append("," & "D:" & Wx.DewPoint)
                    Dim lblLeft = New Label()
                    lblLeft.Text = sbText.ToString
                    lblLeft.AutoSize = False
                    lblLeft.Dock = DockStyle.Fill
                    SetLblText(Me.lblLeft, sbText.ToString)
                    sbText.Clear()

                    ' A number above 10 becomes "10+SM", so "15" gives "10+SM" and "3" gives
                    ' "3SM". CAVOK also gives "10+SM", and text IsNumeric rejects, such as "1/2",
                    ' is shown as is.
                    If Wx.VisibilitySM <> "" Then
                        Dim vis As String = Wx.VisibilitySM
                        Dim sVis As String = ""
                        If IsNumeric(vis) Then
                            If CDbl(vis) > 10 Then
                                sVis = "10+SM"
                            Else
                                sVis = vis & "SM"
                            End If
                        ElseIf vis = "CAVOK" Then
                            sVis = "10+SM"
                        Else
                            sVis = vis
                        End If
                        sbText.AppendLine("Visibility: " & sVis)
                    End If

                    ' A variable wind under 6 kts reads "VRB-Var" and 0 kts reads "Calm". A
                    ' variable wind of 8 kts reads "VRB@8kts", and 050 at 12 kts reads "Wind:
                    ' 050:12kts", the "000" format padding the direction.
                    If Wx.WindDirStr = "VRB" AndAlso Wx.WindSpeedKts < 6 Then
                        sbText.Append("Wind: VRB-Var")
                    ElseIf Wx.WindSpeedKts = 0 Then
                        sbText.Append("Wind: Calm")
                    Else
                        If Wx.WindDirStr = "VRB" Then
                            sbText.Append("Wind: VRB@" & Wx.WindSpeedKts & "kts")
                        Else
                            sbText.Append("Wind: " & Format(Wx.WindDirection, "000") & ":" & Wx.WindSpeedKts & "kts")
                        End If
                    End If
                    ' The gust is appended after whichever wind text was chosen, e.g. " G25".
                    If Wx.WindGustKts > 0 Then
                        sbText.Append(" G" & Wx.WindGustKts)
                    End If
                    SetLblText(lblRight, sbText.ToString)

                    sbText.Clear()
                    ' Altimeter is formatted with two decimals (29.92) and QNH padded to four
                    ' digits, so 998 shows as "0998".
                    sbText.Append("Presure: " & Format(Wx.Altimeter, "00.00") & ",QNH:" & Format(Wx.QNH, "0000"))
                    Dim lblRB = New Label()
                    lblRB.Text = sbText.ToString
                    lblRB.AutoSize = False
                    lblRB.Dock = DockStyle.Fill

                    SetLblText(lblRightBot, sbText.ToString)
                    ' Exits here after a full draw so the no-weather text below is skipped; the
                    ' Finally still clears the busy flag.
                    Exit Sub
                End If
            End If

            ' Reached when there is no METAR or its FullString is empty: the caption keeps the
            ' ICAO code and the other labels are cleared.
            SetLblText(lblLeft, "No Wx Info @ Apt.")
            SetLblText(lblRightBot, "")
            SetCtlText(gbInfo, "Wx@" & Apt.ICAO_Code)
            SetLblText(lblRight, "")
        Catch ex As Exception

        Finally
            mDisplayWeatherRunning = False
        End Try
    End Sub
    Dim mDisplayWeatherRunning As Boolean
    ''' <summary>
    ''' Public entry for weather mode: sets the flags so later weather events redraw weather, draws
    ''' the airport's CurrentWeather, then shows the panel. Any exception, such as one from a
    ''' Nothing airport, is caught and the panel is left as it was.
    ''' </summary>
    Public Sub DisplayWeather(ByVal tApt As Airport)
        UpdateInfoPanel = False
        DisplayMETAR = True
        Try
            DisplayWeather(tApt, tApt.CurrentWeather)
            Me.gbInfo.Visible = True
        Catch ex As Exception
            Dim msg As String = ex.ToString
        End Try
    End Sub
End Class
