Imports Equin.ApplicationFramework
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

''' <summary>
''' Members of the airport information form that its other pieces call: map set-up, the loaders
''' run for each airport shown, the display helpers and the handlers of global events.
''' </summary>
Partial Public Class frmAptInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set once the map has its provider, overlays and handlers, so loaders may draw on it.
    ''' </summary>
    Private f2DMapIsLoaded As Boolean

    ''' <summary>
    ''' The overlay holding the airport's runway labels and hotspots.
    ''' </summary>
    Private ReadOnly Property gmapMarkers As GMapOverlay
        Get
            Return routeOverlay
        End Get
    End Property

#Region "Map"

    ''' <summary>
    ''' Creates the map overlays. Gate markers are kept in the gates overlay.
    ''' </summary>
    Private Sub InitGMap()
        createMapOverlays()
        mGMapOverlay = gatesOverlay
    End Sub

    ''' <summary>
    ''' Puts a purple marker on the map for every gate in the (filtered) gate list.
    ''' </summary>
    Private Sub SetupGMap()
        If mGMapOverlay Is Nothing Then Exit Sub
        mGMapOverlay.Markers.Clear()
        mTowerMarker = Nothing
        If mcolGates Is Nothing Then Exit Sub
        For Each item As Object In mcolGates
            Dim gt As Gate = TryCast(item.[Object], Gate)
            If gt Is Nothing OrElse Not gt.PositionLatLon.HasValue Then Continue For
            Dim mk As New GMarkerGoogle(gt.PositionLatLon.Value, GMarkerGoogleType.purple_dot) With {.ToolTipText = gt.GateName}
            mk.Tag = gt
            mGMapOverlay.Markers.Add(mk)
        Next
        GMapRefresh(GMap1)
    End Sub

    Private Sub LoadGateMarkers()
        SetupGMap()
    End Sub

    ''' <summary>
    ''' Labels the airport's runways on the map.
    ''' </summary>
    Private Sub LoadGMapMarkers(apt As Airport)
        DisplayRunways(apt)
    End Sub

    ''' <summary>
    ''' Marks the taxi hotspots of the current airport: blue inbound, green outbound.
    ''' </summary>
    Private Sub LoadHotspotImages()
        Dim apt As Airport = Me.Airport
        If apt Is Nothing OrElse routeOverlay Is Nothing Then Exit Sub
        For Each p As TaxiPoint In apt.TaxiPoints
            If Not p.PositionLatLon.HasValue Then Continue For
            Dim mk As GMarkerGoogle
            If p.Type = TaxiPointType.TAXI_HOTSPOT_INBOUND Then
                mk = New GMarkerGoogle(p.PositionLatLon.Value, GMarkerGoogleType.blue_dot)
            ElseIf p.Type = TaxiPointType.TAXI_HOTSPOT_OUTBOUND Then
                mk = New GMarkerGoogle(p.PositionLatLon.Value, GMarkerGoogleType.green_dot)
            Else
                Continue For
            End If
            mk.ToolTipText = p.Name
            mk.Tag = p
            routeOverlay.Markers.Add(mk)
        Next
        GMapRefresh(GMap1)
    End Sub

#End Region

#Region "Loaders"

    ''' <summary>
    ''' Fills the weather tab (METAR and TAF) for the airport.
    ''' </summary>
    Private Sub LoadClimateData(apt As Airport)
        If apt Is Nothing Then Exit Sub
        DisplayWeather(apt)
        DisplayTAF(apt)
    End Sub

    ''' <summary>
    ''' Lists the centre (ARTCC) and airport controller frequencies.
    ''' </summary>
    Private Sub LoadSectors(apt As Airport)
        DisplayRemainingCtlrFreq(apt)
    End Sub

    ''' <summary>
    ''' Binds the airport's gates to the gate list, as a view like the one EnableDisableGateTab
    ''' sorts and filters (its items are ObjectView(Of Gate)).
    ''' </summary>
    Private Sub LoadGates(apt As Airport)
        If apt Is Nothing Then Exit Sub
        bsGates.DataSource = New BindingListView(Of Gate)(apt.GateList)
    End Sub

    ''' <summary>
    ''' Shows everything about the airport: the data that LoadMarkers fills, then its weather.
    ''' </summary>
    Private Sub PopulateForAirport(apt As Airport)
        If apt Is Nothing Then Exit Sub
        LoadMarkers(apt)
        DisplayAirportInfo()
    End Sub

    Private Sub bsAirportDisplay()
        bsAirport.ResetBindings(False)
        PopulateForAirport(Me.Airport)
    End Sub

#End Region

#Region "Display helpers"

    Private Sub ClearControl(GpBox As GroupBox, txt As String)
        SetGroupBoxText(GpBox, txt)
    End Sub

    Private Sub TextBoxSetText(lbl As Label, txt As String)
        SetLabelText(lbl, txt)
    End Sub

    ''' <summary>
    ''' Writes the first (left) column of a two-column display.
    ''' </summary>
    Private Sub RemoveMultiColumns(Disp As Display2Column, txt As String)
        SetDisp2ColLeftText(Disp, txt)
    End Sub

    ''' <summary>
    ''' Writes the second (right) column of a two-column display.
    ''' </summary>
    Private Sub DisplayMultiColumn(Disp As Display2Column, txt As String)
        SetDisp2ColRightText(Disp, txt)
    End Sub

#End Region

#Region "Events"

    Private Sub InfoObjectChanged(Obj As Object)
        If Not TypeOf Obj Is Airport Then Exit Sub
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of Object)(AddressOf InfoObjectChanged), Obj)
            Exit Sub
        End If
        Me.Airport = DirectCast(Obj, Airport)
    End Sub

    Private Sub AptCtlrFrequenciesChanged(Apt As Airport)
        If Me.Airport Is Nothing Then Exit Sub
        frmAptInfo_airportRefresh(Apt)
    End Sub

    Private Sub SelectedGateChanged(NewGate As Gate)
        If NewGate Is Nothing Then Exit Sub
        SelectGate(NewGate)
    End Sub

    Private Sub WeatherChanged(NewMETAR As METAR)
        RefreshWeather(NewMETAR)
    End Sub

    Private Sub WeatherRefreshed()
        DisplayAirportInfo()
    End Sub

    Private Sub ARTCCFreq_Clicked(sender As Object, e As EventArgs)
        ucCtlr_Clicked(CType(sender, ucATCFreq), e)
    End Sub

    Private Sub CtlrFreq_Clicked(sender As Object, e As EventArgs)
        ucCtlr_Clicked(CType(sender, ucATCFreq), e)
    End Sub

#End Region

End Class
