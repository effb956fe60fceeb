' Fills the airport-information form for the airport held by bsAirport: runway, sector, gate,
' climate, distance and map displays. The load handler sets up the satellite map, subscribes to
' shared change events and fills the panels. Setting the Airport property initializes the airport,
' moves the weather subscriptions to it and rebinds bsAirport and bsRunway. The resulting
' DataSourceChanged runs LoadMarkers, which refreshes every panel, and the Set helpers let these
' updates be called from any thread. f2DMapIsLoaded, set only in the load handler, keeps
' LoadMarkers from touching the map before the form has loaded.
Imports Equin.ApplicationFramework
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports Timer = System.Windows.Forms.Timer
Imports TrackingUtils.Geomagnetism
Imports System.Threading


Partial Public Class frmAptInfo
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' When called off the UI thread, the helper re-invokes itself through Control.Invoke, which
    ''' blocks until the marshalled call has run; on the UI thread that call takes the Else branch.
    ''' Each helper below repeats this pattern for its own control type and property.
    ''' </summary>
    Private Sub SetLabelText(lbl As Label, newText As String)
        If lbl.InvokeRequired Then
            lbl.Invoke(New Action(Of Label, String)(AddressOf SetLabelText), lbl, newText)
        Else
            lbl.Text = newText
        End If
    End Sub

    Private Sub SetTextboxText(field As TextBox, newText As String)
        If field.InvokeRequired Then
            field.Invoke(New Action(Of TextBox, String)(AddressOf SetTextboxText), field, newText)
        Else
            field.Text = newText
        End If
    End Sub

    Private Sub SetGroupBoxText(field As GroupBox, newText As String)
        If field.InvokeRequired Then
            field.Invoke(New Action(Of GroupBox, String)(AddressOf SetGroupBoxText), field, newText)
        Else
            field.Text = newText
        End If
    End Sub

    Private Sub SetDisp2ColLeftText(field As Display2Column, newText As String)
        If field.InvokeRequired Then
            field.Invoke(New Action(Of Display2Column, String)(AddressOf SetDisp2ColLeftText), field, newText)
        Else
            field.LeftText = newText
        End If
    End Sub

    Private Sub SetDisp2ColRightText(field As Display2Column, newText As String)
        If field.InvokeRequired Then
            field.Invoke(New Action(Of Display2Column, String)(AddressOf SetDisp2ColRightText), field, newText)
        Else
            field.RightText = newText
        End If
    End Sub
    Private Sub SetDisp2ColRightTextColor(field As Display2Column, newcolor As Color)
        If field.InvokeRequired Then
            field.Invoke(New Action(Of Display2Column, Color)(AddressOf SetDisp2ColRightTextColor), field, newcolor)
        Else
            field.RightTextColor = newcolor
        End If
    End Sub

    ''' <summary>
    ''' InitGMap runs after the provider and drag button are set and before the zoom. The zoom of 10
    ''' is replaced by 14 when an airport is current.
    ''' </summary>
    Private Sub frmAptInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        GMap1.MapProvider = gSatelliteMapSource
        GMap1.DragButton = MouseButtons.Left
        InitGMap()
        GMap1.Zoom = 10

        AddHandler gInfoObjectChanged, AddressOf InfoObjectChanged
        AddHandler gAptCtlrFrequenciesChanged, AddressOf AptCtlrFrequenciesChanged
        AddHandler gSelectedGateChanged, AddressOf SelectedGateChanged

        ' The flag is set before the airport data is loaded, so any LoadMarkers triggered from
        ' here on also positions the map and reloads its markers.
        f2DMapIsLoaded = True

        ' With no current airport, only the marker collection is cleared and the runway displays
        ' keep their earlier text.
        Dim apt = CType(bsAirport.Current, Airport)
        If apt IsNot Nothing Then
            apt.Init(True)

            GMapSetPosition(GMap1, apt.PositionLatLon)
            GMapSetZoom(GMap1, 14)

            ' The load handler passes False, while LoadMarkers passes True. The arrival and
            ' departure lists are read right after this call.
            apt.SetActiveRunways(False)

            ' Several runways can share one in-use threshold, and Distinct keeps each once. For
            ' example, thresholds 27, 27 and 33 display as "27, 33", and an empty result shows
            ' "n/a".
            Dim arrivalRwys = (
                    From r As Runway In apt.ArrivalRunways
                    Select r.InUseThreshold).Distinct
            Dim arrivalList = arrivalRwys.ToList
            Dim departureRwys = (
                    From r As Runway In apt.DepartureRunways
                    Select r.InUseThreshold).Distinct
            Dim departureList = departureRwys.ToList

            If arrivalList.Count > 0 Then
                SetDisp2ColRightText(dispArrivalRW, String.Join(", ", arrivalList))
            Else
                SetDisp2ColRightText(dispArrivalRW, "n/a")
            End If
            If departureList.Count > 0 Then
                SetDisp2ColRightText(dispDepRwys, String.Join(", ", departureList))
            Else
                SetDisp2ColRightText(dispDepRwys, "n/a")
            End If


            LoadGMapMarkers(apt)
            LoadSectors(apt)
            LoadGates(apt)
        Else
            gmapMarkers.Clear()
        End If

        ' The saved filter choices are read with False as the default and copied into both the
        ' globals and the check boxes.
        gFilterGatesByAirline = gAppDataMgr.GetBooleanValue("FilterGatesByAirline", False).Value
        chkGateAirlineFilter.Checked = gFilterGatesByAirline

        gFilterGatesByType = gAppDataMgr.GetBooleanValue("FilterGatesByType", False).Value
        chkGateTypeFilter.Checked = gFilterGatesByType

        ' comboGateTypes needs at least one item here, or setting index 0 throws. The selection is
        ' made before EnableDisableGateTab rebuilds the gate lists and markers.
        comboGateTypes.SelectedIndex = 0
        EnableDisableGateTab()
    End Sub

    ''' <summary>
    ''' EnableDisableGateTab does nothing until bsAirport has a current airport. Airlines are sorted
    ''' by name and use Name for both display and value. Gates are wrapped in a BindingListView
    ''' sorted by GateNameComparer and kept in mcolGates, and the gate markers are then redrawn from
    ''' them.
    ''' </summary>
    Private Sub EnableDisableGateTab()
        If Airport Is Nothing Then Exit Sub

        Dim aList = Airport.AssignedAirlines.OrderBy(Of String)(Function(x) x.Name).ToList
        bsGateAirlines.DataSource = New BindingListView(Of Airline)(aList)
        comboAirlines.DisplayMember = "Name"
        comboAirlines.ValueMember = "Name"


        mcolGates = New BindingListView(Of Gate)(Airport.GateList)
        Dim gateSort As New GateNameComparer
        mcolGates.ApplySort(gateSort)
        bsGates.DataSource = mcolGates

        LoadGateMarkers()
    End Sub

    ''' <summary>
    ''' Mono's BindingSource neither keeps the designer's DataMember of bsILSs nor follows the
    ''' runway shown: the ILS list is bound to the ILSs of the current runway, and the grid bound
    ''' again, since mono's grid maps its columns to the list's properties only when it is bound.
    ''' </summary>
    Private Sub bsRunway_CurrentChanged(sender As Object, e As EventArgs) Handles bsRunway.CurrentChanged
        ' An empty list is bound when no runway is current, so the grid clears instead of keeping
        ' the previous runway's ILSs.
        Dim rwy = TryCast(bsRunway.Current, Runway)
        bsILSs.DataSource = If(rwy Is Nothing, New List(Of ILS), rwy.ILSs.ToList)
        dgvILSs.DataSource = Nothing
        dgvILSs.DataSource = bsILSs
    End Sub

    ''' <summary>
    ''' The Airport setter assigns DataSource, so LoadMarkers runs for each airport assigned there.
    ''' </summary>
    Private Sub AirportSource_DataSourceChanged(sender As Object, e As EventArgs) Handles bsAirport.DataSourceChanged
        If bsAirport.Current IsNot Nothing Then
            LoadMarkers(CType(bsAirport.Current, Airport))
        End If
    End Sub

    ''' <summary>
    ''' A Nothing airport leaves every display unchanged. Distance and bearing need both gSim and
    ''' gAcft, and otherwise show "n/a". Distance is rounded to one decimal and followed by a thin
    ''' space (U+2009) and "nm", so 12.345 shows as "12.3 nm". Bearing is followed by a degree sign.
    ''' </summary>
    Private Sub LoadMarkers(a As Airport)
        If a IsNot Nothing Then
            a.Init(True)
            If gSim IsNot Nothing Then
                If gAcft IsNot Nothing Then
                    SetDisp2ColRightText(dispDistance, Math.Round(gAcft.GetDistanceToAirport(a), 1).ToString & ChrW(8201) & "nm")
                    SetDisp2ColRightText(dispBearing, gAcft.getBearingToAirport(a).ToString & Chr(176))
                Else
                    SetDisp2ColRightText(dispDistance, "n/a")
                    SetDisp2ColRightText(dispBearing, "n/a")
                End If
            Else
                SetDisp2ColRightText(dispDistance, "n/a")
                SetDisp2ColRightText(dispBearing, "n/a")
            End If


            LoadClimateData(a)
            LoadSectors(a)

            LoadGates(a)

            a.SetActiveRunways(True)

            Dim arrivalRwys = (
                From r As Runway In a.ArrivalRunways
                Select r.InUseThreshold).Distinct
            Dim arrivalList = arrivalRwys.ToList
            Dim departureRwys = (
                From r As Runway In a.DepartureRunways
                Select r.InUseThreshold).Distinct
            Dim departureList = departureRwys.ToList

            If arrivalList.Count > 0 Then
                SetDisp2ColRightText(dispArrivalRW, String.Join(", ", arrivalList))
            Else
                SetDisp2ColRightText(dispArrivalRW, "n/a")
            End If
            If departureList.Count > 0 Then
                SetDisp2ColRightText(dispDepRwys, String.Join(", ", departureList))
            Else
                SetDisp2ColRightText(dispDepRwys, "n/a")
            End If

            ' A runway list turns red when any of its runways reports WindTooHigh, and aqua
            ' otherwise. An empty list gives False from Any, so "n/a" shows in aqua.
            If a.ArrivalRunways.Any(Function(x) x.WindTooHigh) Then
                SetDisp2ColRightTextColor(dispArrivalRW, Color.Red)
            Else
                SetDisp2ColRightTextColor(dispArrivalRW, Color.Aqua)
            End If
            If a.DepartureRunways.Any(Function(x) x.WindTooHigh) Then
                SetDisp2ColRightTextColor(dispDepRwys, Color.Red)
            Else
                SetDisp2ColRightTextColor(dispDepRwys, Color.Aqua)
            End If

            ' Before the load handler sets the flag, an assigned airport fills the panels but
            ' leaves the map alone, and the load handler then does the map work itself.
            If f2DMapIsLoaded = True Then
                If a IsNot Nothing Then
                    GMapSetPosition(GMap1, a.PositionLatLon)
                    GMapSetZoom(GMap1, 14)
                    LoadGMapMarkers(a)
                    LoadHotspotImages()
                Else
                    gmapMarkers.Clear()
                End If
            End If

            EnableDisableGateTab()
        End If
    End Sub


    ''' <summary>
    ''' The getter reads bsAirport.Current, so it returns Nothing until a DataSource is set. The
    ''' setter ignores Nothing and keeps the old airport bound.
    ''' </summary>
    Public Property Airport As Airport
        Get
            Return CType(bsAirport.Current, Airport)
        End Get

        Set(apt As Airport)
            If apt IsNot Nothing Then
                apt.Init(True)
                Dim oldApt = CType(bsAirport.Current, Airport)
                ' Removing each handler before adding it keeps a single subscription when the same
                ' airport is assigned again. Dropping the old airport's handler stops its weather
                ' changes from reaching this form. The static XPWeather.WeatherRefreshed event is
                ' treated the same way.
                If oldApt IsNot Nothing Then RemoveHandler oldApt.CurrentWeatherChanged, AddressOf WeatherChanged
                RemoveHandler apt.CurrentWeatherChanged, AddressOf WeatherChanged
                AddHandler apt.CurrentWeatherChanged, AddressOf WeatherChanged
                RemoveHandler XPWeather.WeatherRefreshed, AddressOf WeatherRefreshed
                AddHandler XPWeather.WeatherRefreshed, AddressOf WeatherRefreshed
                ' When the DataSource changes, BindingSource raises DataSourceChanged, so
                ' LoadMarkers runs for the new airport before ResetBindings.
                bsAirport.DataSource = apt
                bsAirport.ResetBindings(False)
                ' Mono's BindingSource drops the designer's DataMember when DataSource is set after it
                ' (bsRunway then lists the airport itself): the runways are bound again from the new airport,
                ' from the first runway (mono keeps the old position, past the end of the one-item list in between).
                bsRunway.Position = 0
                bsRunway.DataMember = ""
                bsRunway.DataMember = "Runways"

                Dim allAirlines = (From g As Gate In Airport.GateList
                        Select g.AssignedAirlines).Distinct.ToList()

                Dim allAirlines2 = New List(Of Airline)

                For Each e In allAirlines
                    allAirlines2.AddRange(e)
                Next

                allAirlines2 = allAirlines2.Distinct().OrderBy(Of String)(Function(x) x.Name).ToList

                ' Rebuilds the airline and gate bindings and the gate markers against the newly
                ' bound airport.
                EnableDisableGateTab()

            End If
        End Set
    End Property

End Class
