''' <summary>
''' Lists nearby ATC controllers and lets the user pick one as the standby com controller.
''' DisplayFrequencies gathers up to three ARTCC controllers, taken after ordering by frequency,
''' plus the controllers of airports within the numRange distance of Position. It removes duplicates
''' and assigns the result to Controllers, whose setter binds the list and reselects the entry
''' matching the current standby controller. Picking an entry pushes it to gRadioStack and
''' gATCListener. This happens only after Load has cleared _NoFreqChange, and not while the setter
''' or Load hold _AlreadyholdingUpdate.
''' </summary>
Public Class ucFreqDisplay
    Private _Controllers As List(Of ATCController)
    Private _AlreadyholdingUpdate As Boolean
    ''' <summary>
    ''' Starts True so selection events raised before Load completes never change the radio.
    ''' </summary>
    Private _NoFreqChange As Boolean = True
    Private _Position As GeoPoint
    Public Property Controllers As List(Of ATCController)
        Get
            Return _Controllers
        End Get
        Set(value As List(Of ATCController))
            _AlreadyholdingUpdate = True
            Try
                ' Nothing entries are removed from the caller's list in place, so the FindIndex
                ' lambda below never reads ShortNameAndFreq from Nothing.
                value.RemoveAll(Function(cntlr) cntlr Is Nothing)
                _Controllers = value
                Dim lindex = -1
                If gRadioStack IsNot Nothing AndAlso gRadioStack.StandbyComController IsNot Nothing Then
                    ' Matching is by ShortNameAndFreq text rather than by reference, because the
                    ' list is rebuilt on each refresh.
                    lindex = _Controllers.FindIndex(Function(c) c.ShortNameAndFreq = gRadioStack.StandbyComController.ShortNameAndFreq)
                End If
                ' Rebinding can raise SelectedValueChanged; the held flag makes the handler ignore
                ' it.
                listFreqs.DataSource = _Controllers
                If lindex > -1 Then
                    If listFreqs.Items.Count > lindex Then listFreqs.SelectedIndex = lindex
                End If
                _AlreadyholdingUpdate = False
            Catch ex As Exception
                Dim stmp = ex.Message
            End Try

        End Set
    End Property
    Private Sub listFreqs_SelectedValueChanged(sender As Object, e As EventArgs) Handles listFreqs.SelectedValueChanged
        If _AlreadyholdingUpdate Then Return
        If _NoFreqChange Then Return
        If gRadioStack Is Nothing Then Return

        If listFreqs.SelectedIndex > -1 Then
            ' The selected index maps straight into Controllers because the list box is bound to
            ' that list.
            gRadioStack.StandbyComController = Controllers(listFreqs.SelectedIndex)
            gATCListener.SelectedStbyController = Controllers(listFreqs.SelectedIndex)
        End If

    End Sub

    Public Property Position As GeoPoint
        Get
            Return _Position
        End Get
        Set(value As GeoPoint)
            _Position = value
        End Set
    End Property

    Public Sub DisplayFrequencies()
        Dim lControls As New List(Of ATCController)
        Dim lrange = numRange.Value

        If _Position IsNot Nothing Then
            ' With no position or no controller data, lControls stays empty and the list is
            ' cleared.
            If Not _Position.IsEmpty AndAlso FlightData.ATCControllers IsNot Nothing Then
                Try
                    'First, get the 3 closest ARTCC's
                    lControls.AddRange(modP2ADataGlobal.GetARTCCControllersInRange(Position, CInt(gMaxATCFreqDistance), 0).OrderBy(Function(ctrlr) ctrlr.Freq).Take(3))
                    'Now, get airports within our perameters
                    Dim lairports = FlightData.GetAirportsWithinRange(Position, lrange, True)

                    'now get controllers at each airport
                    For Each apt As Airport In lairports
                        lControls.AddRange(apt.GetResolvedControllerList)
                    Next
                Catch ex As Exception
                    Dim stmp = ex.ToString
                End Try
            End If
        End If

        ' Distinct drops controllers returned by both the ARTCC query and an airport, using
        ' ATCController's equality.
        Controllers = lControls.Distinct.ToList

    End Sub

    Private Sub numRange_ValueChanged(sender As Object, e As EventArgs) Handles numRange.ValueChanged
            ' The range change refreshes Position from the aircraft, while a visibility change
            ' reuses the stored Position.
            If gAcft IsNot Nothing Then Position = gAcft.Position
            DisplayFrequencies()
    End Sub
    Private Sub numRange_VisibleChanged(sender As Object, e As EventArgs) Handles numRange.VisibleChanged
        DisplayFrequencies()
    End Sub


    Private Sub listFreqs_MouseEnter(sender As Object, e As EventArgs) Handles listFreqs.MouseEnter
        listFreqs.Focus()
    End Sub

    Private Sub ucFreqDisplay_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _AlreadyholdingUpdate = True
        Dim lindex = -1
        If Controllers.Count > 0 Then
            If gRadioStack.StandbyComController IsNot Nothing Then
                lindex = Controllers.FindIndex(Function(c) c.ShortNameAndFreq = gRadioStack.StandbyComController.ShortNameAndFreq)
            End If
        End If
        If lindex > -1 Then
            If listFreqs.Items.Count > lindex Then listFreqs.SelectedIndex = lindex
        End If
        _AlreadyholdingUpdate = False
        ' From here on, user selections update the radio stack.
        _NoFreqChange = False
    End Sub


End Class
