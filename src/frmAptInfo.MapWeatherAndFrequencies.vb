' Drives the airport information form's map layers, weather and forecast text, and controller
' frequency panel, all fed from the airport in bsAirport or Me.Airport. createMapOverlays must run
' first, because every map routine uses the overlay fields directly and would fail on Nothing.
' Gate markers go into gatesOverlay and runway labels into routeOverlay. Each redraw clears its
' overlay before refilling it and then calls GMapRefresh. Weather is split into two text blocks
' shown through RemoveMultiColumns and DisplayMultiColumn. The frequency panel is torn down and
' rebuilt on each airport refresh.
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports System.Text
Imports Equin.ApplicationFramework

Partial Public Class frmAptInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All three overlays stay Nothing until createMapOverlays assigns them.
    ''' </summary>
    Private routeOverlay As GMapOverlay
    Private airportOverlay As GMapOverlay
    Private gatesOverlay As GMapOverlay

    ''' <summary>
    ''' Each item is a view wrapper whose Object property holds the Gate, which is how
    ''' DisplayAirportGates unwraps it.
    ''' </summary>
    Private gatesList As BindingListView(Of Gate)

    ''' <summary>
    ''' Set True by both gate-drawing routines and reset to False by ClearGatesOverlay.
    ''' </summary>
    Private controlEvnts As Boolean
    ''' <summary>
    ''' When its Tag gate is still in bsGates, DisplayAirportGates swaps this marker for a pink dot
    ''' copy.
    ''' </summary>
    Private locGateMarker As GMarkerGoogle

    ''' <summary>
    ''' Create GMap1 Overlays.
    ''' </summary>
    Private Sub createMapOverlays()
        routeOverlay = New GMapOverlay("Applicable Procedures")
        airportOverlay = New GMapOverlay("Airports/Runways")
        gatesOverlay = New GMapOverlay("Gates")
        'add the layers to GMap1
        GMap1.Overlays.Add(routeOverlay)
        GMap1.Overlays.Add(airportOverlay)
        GMap1.Overlays.Add(gatesOverlay)
    End Sub

    Private Sub DisplayAirportInfo()
        ' Nothing is shown without an airport, and weather and TAF lookups are skipped while the
        ' form is hidden.
        If Me.Airport IsNot Nothing Then
            If Visible Then
                DisplayWeather(Me.Airport)
                DisplayTAF(Me.Airport)
            End If
        End If
    End Sub

    Private Sub RefreshWeather(ByVal wx As METAR)
        DisplayWeather(wx)
        ' The METAR is used as passed, but the TAF comes from bsAirport.Current, so that must be
        ' the matching airport.
        DisplayTAF(CType(bsAirport.Current, Airport))
    End Sub


    Private Sub txtIdentifier_KeyDown(sender As Object, e As KeyEventArgs) Handles txtIdentifier.KeyDown

        ' Only Enter triggers a lookup; if GetAirport returns Nothing, the form keeps its previous
        ' airport.
        If e.KeyCode = Keys.Enter Then
            Dim arpt As Airport = FlightData.GetAirport(txtIdentifier.Text, True, True)
            If arpt IsNot Nothing Then
                gInfoObject = arpt
                Airport = arpt
                If Me.Airport IsNot Nothing Then bsAirportDisplay()
            End If
        End If
    End Sub
    Private Sub btnRunwayNext_Click(sender As Object, e As EventArgs) Handles btnRunwayNext.Click
        ' Wraps forward: with three runways, positions go 0, 1, 2, then back to 0.
        If bsRunway.Position < bsRunway.Count - 1 Then
            bsRunway.Position += 1
        Else
            bsRunway.Position = 0

        End If
    End Sub
    Private Sub btnRunwayPrev_Click(sender As Object, e As EventArgs) Handles btnRunwayPrev.Click
        ' Wraps backward: with three runways, Prev from position 0 jumps to 2.
        If bsRunway.Position > 0 Then
            bsRunway.Position -= 1
        Else
            bsRunway.Position = bsRunway.Count - 1

        End If
    End Sub

    Private Sub frmAptInfo_airportRefresh(aptObj As Airport)
        If aptObj IsNot Nothing Then
            ' Only an update for the displayed airport's ICAO code rebuilds the panel; Me.Airport
            ' must be set, since its code is read here.
            If aptObj.ICAO_Code = Me.Airport.ICAO_Code Then
                aptObj.RefreshControllers()
                DisplayRemainingCtlrFreq(Me.Airport)
            End If
        End If
    End Sub

#Region "Map"

    Private Sub SelectGate(ByVal gt As Gate)
        ' Moving the binding position makes gt the current gate for every control bound to
        ' bsGates.
        bsGates.Position = bsGates.IndexOf(gt)

    End Sub
#End Region

    Private Sub SetAirportDataSource(ByVal obj As Object)
        ' Anything other than an Airport is ignored, so the binding keeps its old source.
        If obj Is Nothing Then Exit Sub
        If TypeOf obj Is Airport Then
            Me.bsAirport.DataSource = obj
        End If
    End Sub

    Private Sub DisplayAirportMap()
        Dim apt As Airport
        Dim gateItems As List(Of Gate)
        If bsAirport.Current IsNot Nothing Then
            apt = CType(bsAirport.Current, Airport)
            ' Clearing first keeps repeated calls from stacking duplicate markers.
            gatesOverlay.Clear()

            controlEvnts = True

            ' Draws the airport's full GateList, whereas DisplayAirportGates draws only the
            ' entries in gatesList.
            gateItems = apt.GateList
            For Each gt As Gate In gateItems
                AddGMarker(gt, GMarkerGoogleType.red, False)
            Next

            Call GMapRefresh(GMap1)

        End If
    End Sub
    '
    ' <summary>
    ' Display airport gates on map
    ' </summary>
    ' <remarks></remarks>    
    Private Sub DisplayAirportGates()
        Dim apt As Airport

        If bsAirport.Current IsNot Nothing Then
            apt = CType(bsAirport.Current, Airport)
            gatesOverlay.Clear()
            controlEvnts = True

            If gatesList.Count > 0 Then
                For Each gtView As Object In gatesList
                    ' gtView is typed Object, so the Object property is resolved late-bound at run
                    ' time.
                    AddGMarker(CType(gtView.[Object], Gate), GMarkerGoogleType.red, False)
                Next
                Call GMapRefresh(GMap1)
            End If
            ' Copies the highlighted gate's position, tooltip and Tag into a pink dot marker, so
            ' it stands out among the red ones.
            If locGateMarker IsNot Nothing Then
                If Me.bsGates.Contains(locGateMarker.Tag) Then
                    Dim currentGateLoc As New GMarkerGoogle(locGateMarker.Position, GMarkerGoogleType.pink_dot) With {.ToolTipText = locGateMarker.ToolTipText}
                    currentGateLoc.Tag = locGateMarker.Tag
                    gatesOverlay.Markers.Remove(locGateMarker)
                    gatesOverlay.Markers.Add(currentGateLoc)
                End If
            End If
        End If
    End Sub
    '
    Private Sub ClearGatesOverlay()
        controlEvnts = False
        ' Unlike the draw routines, this also clears the overlay's routes.
        gatesOverlay.Markers.Clear()
        gatesOverlay.Routes.Clear()
    End Sub
    '
    Private Sub AddGMarker(ByVal GateObj As Gate, ByVal GMarkerType As GMarkerGoogleType, ByVal bCurrentGate As Boolean)
        Dim GMarker As GMarkerGoogle
        ' Each gate needs a position, because reading Value on an empty nullable throws.
        GMarker = New GMarkerGoogle(GateObj.PositionLatLon.Value, GMarkerType)
        GMarker.ToolTipText = GateObj.GateName
        ' The Tag keeps the Gate so a marker can be traced back to its gate, as
        ' DisplayAirportGates does with bsGates.Contains.
        GMarker.Tag = GateObj
        gatesOverlay.Markers.Add(GMarker)

    End Sub

    Private Sub DisplayRunways(ByVal value As Airport)
        Dim gmo As GMapMarkerText, rwyFont As Font
        Dim rwyLbl As String
        ' Old labels are cleared even when value is Nothing, so a stale airport's runways never
        ' remain.
        routeOverlay.Markers.Clear()
        If value IsNot Nothing Then
            If value.Runways.Count > 0 Then
                rwyFont = New Font("Segoe UI", 12.0!, FontStyle.Bold)
                For Each rwy As Runway In value.Runways
                    rwyLbl = rwy.Name
                    If rwy.ILS IsNot Nothing Then
                        ' A runway with an ILS gets a two-line label: the runway name, then "ILS:
                        ' " and the frequency after a CR LF.
                        rwyLbl = rwyLbl & ChrW(13) & ChrW(10) & "ILS: " & rwy.ILS.Frequency
                    End If
                    gmo = New GMapMarkerText(rwy.PositionLatLon, rwyLbl, rwyFont, Brushes.Gold, True, Color.DarkBlue)
                    routeOverlay.Markers.Add(gmo)
                Next
                GMapRefresh(GMap1)
            End If
        End If
    End Sub
#Region "Weather"

#Region "Metar"
    Private Sub DisplayWeather(ByVal apt As Airport)
        Dim wx As METAR
        ' apt must not be Nothing. A missing observation blanks both weather blocks and shows NOT
        ' AVAILABLE.
        wx = apt.CurrentWeather
        If wx IsNot Nothing Then
            DisplayWeather(wx)
        Else
            ClearControl(GroupBox4, "Weather Current as of: ")
            RemoveMultiColumns(dispWX, "Weather Forecast:")
            DisplayMultiColumn(dispWX, "")
            TextBoxSetText(lblMETARStr, "NOT AVAILABLE")
        End If
    End Sub

    Private Sub DisplayWeather(ByVal wx As METAR)
        Dim wxText As StringBuilder
        Dim deck As CloudDeck
        ' The first block holds sky, precipitation, temperature and dew point; the second holds
        ' visibility, wind, altimeter and QNH.
        If wx IsNot Nothing Then
            TextBoxSetText(lblMETARStr, wx.FullString)
            ClearControl(GroupBox4, "Weather Current as of: " & String.Format("", wx.ObservationTime.ToUniversalTime()) & "")
            wxText = New StringBuilder()
            If Not String.IsNullOrEmpty(CStr(wx.SkyCondition)) Then
                wxText.Append("")
                ' Four sky cases are checked in order: value 0, CAVOK, exactly one deck (base
                ' shown only when above zero), then every deck.
                If wx.SkyCondition = 0 Then
                    wxText.Append("")
                ElseIf wx.SkyCondition = SkyCondition.CAVOK Then
                    wxText.Append("")
                ElseIf wx.CloudDecks.Count = 1 Then
                    deck = wx.CloudDecks(0)
                    If deck.BaseInFeet > 0 Then
                        wxText.Append("" & CStr(deck.BaseInFeet))
                    End If
                    ' Coverage names are looked up through the SkyCondition enum type, so deck
                    ' coverage values must exist in that enum.
                    wxText.Append([Enum].GetName(wx.SkyCondition.GetType(), deck.CloudCoverage))
                Else
                    For Each cd As CloudDeck In wx.CloudDecks
                        wxText.Append("" & CStr(cd.BaseInFeet) & "" & [Enum].GetName(wx.SkyCondition.GetType(), cd.CloudCoverage))
                    Next
                End If
                wxText.AppendLine("")
            End If
            If Not String.IsNullOrEmpty(wx.Precipitation) Then
                wxText.AppendLine("" & wx.Precipitation)
            Else
                wxText.AppendLine("")
            End If
            wxText.Append("" & CStr(wx.Temperature) & "")
            wxText.AppendLine("" & CStr(wx.DewPoint) & "")
            RemoveMultiColumns(dispWX, wxText.ToString())
            ' The builder is emptied and reused for the second block.
            wxText.Clear()
            If Not String.IsNullOrEmpty(wx.VisibilitySM) Then
                Dim vis As String = wx.VisibilitySM
                Dim visText As String = ""
                ' Only numeric visibility is compared with 50; any other non-empty text is shown
                ' unchanged.
                If IsNumeric(vis) Then
                    If CDbl(vis) > 50 Then
                        visText = vis & ""
                    Else
                        visText = vis & ""
                    End If
                ElseIf vis = "" Then
                    visText = ""
                Else
                    visText = vis
                End If
                wxText.AppendLine("" & visText)
            End If
            ' Order matters here. With no direction, 4 knots takes the first branch while 12 knots
            ' falls through to the third. A direction with 0 knots takes the second branch.
            If wx.WindDirStr = "" AndAlso wx.WindSpeedKts < 6 Then
                wxText.Append("")
            ElseIf wx.WindSpeedKts = 0 Then
                wxText.Append("")
            ElseIf wx.WindDirStr = "" Then
                wxText.Append("" & CStr(wx.WindSpeedKts) & "")
            Else
                wxText.Append("" & Format(wx.WindDirection, "") & "" & CStr(wx.WindSpeedKts) & "")
            End If
            ' Gusts are added only when above zero.
            If wx.WindGustKts > 0 Then
                wxText.Append("" & CStr(wx.WindGustKts))
            End If
            wxText.Append("")
            wxText.Append("" & Format(wx.Altimeter, "") & "")
            wxText.Append("" & Format(wx.QNH, "") & "")
            DisplayMultiColumn(dispWX, wxText.ToString())
        End If
    End Sub

#End Region

#Region "TAF"
    Private Sub DisplayTAF(apt As Airport)
        Dim tafStr As String

        ' N/A means no airport; NOT AVAILABLE means the lookup returned nothing or an empty
        ' string.
        If apt Is Nothing Then
            txtTAFStr.Text = "N/A"
            Exit Sub
        End If
        tafStr = XPWeather.GetTAF(apt.ICAO_Code)
        If String.IsNullOrEmpty(tafStr) Then
            txtTAFStr.Text = "NOT AVAILABLE"
            Exit Sub
        Else
            txtTAFStr.Text = tafStr
        End If

    End Sub
#End Region

#End Region

#Region "Frequency"

    Private Sub DisplayRemainingCtlrFreq(ByVal value As Airport)
        Dim freqView As ucATCFreq, noCtlr As ATCController
        Dim ctlrs As IOrderedEnumerable(Of ATCController)
        If value IsNot Nothing Then
            ' The snapshot from ToList is needed because disposing a child removes it from
            ' tableFreqs.Controls during the loop.
            For Each oldView As Control In tableFreqs.Controls.Cast(Of Control)().ToList()
                oldView.Dispose()
            Next
            tableFreqs.Controls.Clear()
            ' The entry from GetARTCController, when found, always sits first, ahead of the
            ' airport's own controllers.
            Dim arctc As ATCController = GetARTCController(value.Position)
            If arctc IsNot Nothing Then
                freqView = New ucATCFreq(arctc)
                AddHandler freqView.Clicked, AddressOf ARTCCFreq_Clicked
                freqView.Dock = DockStyle.Fill
                freqView.Tag = arctc
                tableFreqs.Controls.Add(freqView)
            End If

            ' Init runs before Controllers is read. OrderBy is stable, so controllers in the same
            ' Category keep their original order.
            value.Init(True)
            ctlrs = value.Controllers.OrderBy(Function(n) n.Category)
            For Each crtl As ATCController In ctlrs
                Dim viewFreq As New ucATCFreq(crtl)
                AddHandler viewFreq.Clicked, AddressOf CtlrFreq_Clicked
                viewFreq.Dock = DockStyle.Fill
                viewFreq.Tag = crtl
                tableFreqs.Controls.Add(viewFreq)
            Next
            ' A final entry for an empty ATCController ends the list and has no Clicked handler.
            noCtlr = New ATCController
            freqView = New ucATCFreq(noCtlr)

            tableFreqs.Controls.Add(freqView)
        End If
    End Sub
    Private Sub ucCtlr_Clicked(sender As ucATCFreq, e As EventArgs)
        If gRadioStack IsNot Nothing Then
            ' Any channel other than 1 routes the controller to Com2 standby; nothing happens
            ' without a radio stack.
            If gRadioStack.ActiveComChannel = 1 Then
                gRadioStack.Com1StandbyCtlr = sender.ATCCtlr
            Else
                gRadioStack.Com2StandbyCtlr = sender.ATCCtlr
            End If
            gATCListener.SelectedStbyController = sender.ATCCtlr
        End If
    End Sub

    Private Sub tableFreqs_Enter(sender As Object, e As EventArgs)
        ' Pulls focus onto the panel itself when it is entered.
        Dim ucfocus As Boolean = tableFreqs.Focus()
    End Sub
#End Region

    Private Sub cbGates_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbGates.SelectedValueChanged
    End Sub

End Class
