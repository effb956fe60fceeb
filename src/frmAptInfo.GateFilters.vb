' Drives the airport form's gate tab. Two check boxes and two combos narrow a filterable gate view
' by airline name and by parking type, and each change saves the choice through gAppDataMgr and
' then runs ApplyGateFilters. ApplyGateFilters filters mcolGates, calls SetupGMap, and
' re-highlights the gate shown in cbGates. A marker click and a cbGates pick both end in
' HighlightGateMarker, which swaps the chosen marker for a pink copy, turns the previous one back
' to purple, and keeps mTowerMarker on the pink copy. Double-clicking an ILS row copies its
' frequency to the active nav radio's standby.
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.ToolTips
Imports GMap.NET.WindowsForms.Markers
Imports Equin.ApplicationFramework
Imports System.ComponentModel

Partial Public Class frmAptInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Overlay whose markers carry their Gate in Tag; the marker lookups below match on that Tag.
    ''' </summary>
    Private mGMapOverlay As GMapOverlay
    ''' <summary>
    ''' Filterable view of the gates; ApplyFilter and RemoveFilter here decide which gates remain.
    ''' </summary>
    Private mcolGates As BindingListView(Of Gate)
    ''' <summary>
    ''' The current highlight, which is the pink copy and not the marker that was clicked; Nothing
    ''' until the first highlight.
    ''' </summary>
    Private mTowerMarker As GMarkerGoogle
    ''' <summary>
    ''' Parking types the type filter accepts; it stays Nothing until a gate-type selection is first
    ''' processed.
    ''' </summary>
    Private mlstGateParkingAreas As List(Of ParkingAreaType)
    ''' <summary>
    ''' Gate-type combo value that mlstGateParkingAreas was last built from.
    ''' </summary>
    Private mGateFilterType As String

    ''' <summary>
    ''' The colour is changed by swapping markers: a pink copy with the same position, tooltip and
    ''' Tag takes the clicked marker's place. A Nothing marker changes nothing, which covers a gate
    ''' that has no marker.
    ''' </summary>
    Private Sub HighlightGateMarker(marker As GMarkerGoogle)

        ' Change the color of the clicked marker and set the last one back to its original color
        If marker IsNot Nothing Then

            If Me.mTowerMarker IsNot Nothing Then
                ' The old highlight is restored as purple only if its gate is still in bsGates, so
                ' a gate that has been filtered out loses its marker.
                If Me.bsGates.Contains(Me.mTowerMarker.Tag) Then
                    Dim oldPurpleGoogleMarker As GMarkerGoogle = New GMarkerGoogle(Me.mTowerMarker.Position, GMarkerGoogleType.purple_dot) With {
                        .ToolTipText = Me.mTowerMarker.ToolTipText}
                    oldPurpleGoogleMarker.Tag = Me.mTowerMarker.Tag
                    Me.mGMapOverlay.Markers.Add(oldPurpleGoogleMarker)
                End If
                Me.mGMapOverlay.Markers.Remove(Me.mTowerMarker)
            End If

            Me.mTowerMarker = marker

            ' The copy must keep the Tag, because Tag is how markers are matched back to gates.
            Dim towerDiamondGoogleMarker As GMarkerGoogle = New GMarkerGoogle(Me.mTowerMarker.Position, GMarkerGoogleType.pink_dot) With {
                .ToolTipText = Me.mTowerMarker.ToolTipText}
            towerDiamondGoogleMarker.Tag = Me.mTowerMarker.Tag
            ' mTowerMarker still refers to the clicked marker here, so this removes the original
            ' before its pink copy is added.
            Me.mGMapOverlay.Markers.Remove(Me.mTowerMarker)
            Me.mGMapOverlay.Markers.Add(towerDiamondGoogleMarker)
            Me.mTowerMarker = towerDiamondGoogleMarker

            ' bsGates is moved to the clicked gate before cbGates is read, so the airline list is
            ' filled from whatever cbGates shows after the move.
            Me.bsGates.Position = Me.bsGates.IndexOf(marker.Tag)
            If Me.cbGates.SelectedItem IsNot Nothing Then
                If Me.cbGates.SelectedItem.Object IsNot Nothing Then
                    gSelectedGate = DirectCast(Me.cbGates.SelectedItem.Object, Gate)

                    Me.lbGateAirlines.DataSource = gSelectedGate.AssignedAirlines
                    Me.lbGateAirlines.DisplayMember = "DisplayName"
                End If
            End If

        End If

    End Sub

    Private Sub GMap1_OnMarkerClick(item As GMapMarker, e As MouseEventArgs) Handles GMap1.OnMarkerClick

        Me.HighlightGateMarker(CType(item, GMarkerGoogle))

    End Sub

    Private Sub chkGateAirlineFilter_CheckedChanged(sender As Object, e As EventArgs) Handles chkGateAirlineFilter.CheckedChanged

        gFilterGatesByAirline = Me.chkGateAirlineFilter.Checked
        gAppDataMgr.SetBooleanValue("FilterGatesByAirline", gFilterGatesByAirline, True)

        'initialize filter as necessary
        Me.ApplyGateFilters()
    End Sub

    Private Sub chkGateTypeFilter_CheckedChanged(sender As Object, e As EventArgs) Handles chkGateTypeFilter.CheckedChanged

        gFilterGatesByType = Me.chkGateTypeFilter.Checked
        gAppDataMgr.SetBooleanValue("FilterGatesByType", gFilterGatesByType, True)

        'initialize filter as necessary
        Me.ApplyGateFilters()
    End Sub

    ''' <summary>
    ''' Rebuilds the type list if needed, filters mcolGates by airline, type, both or neither, calls
    ''' SetupGMap, and re-highlights the selected gate.
    ''' </summary>
    Private Sub ApplyGateFilters()

        'what is the appropriate filter based on gate type? this almost certainly should be implemented in the class instead of here
        If Me.comboGateTypes.SelectedItem <> Me.mGateFilterType Then

            ' Caching the value rebuilds the list only on a real change. A value that matches no
            ' Case below leaves the list empty, and the type filter then hides every gate.
            Me.mGateFilterType = Me.comboGateTypes.SelectedItem

            Me.mlstGateParkingAreas = New List(Of ParkingAreaType)
            Select Case Me.comboGateTypes.SelectedItem

                ' An empty selection accepts every gate, ramp and dock type.
                Case ""
                    'include ramps as well, same as default behavior
                    Me.mlstGateParkingAreas.AddRange({ParkingAreaType.Gate_Heavy, ParkingAreaType.Gate_Medium, ParkingAreaType.Gate_Small,
                                                  ParkingAreaType.Ramp_GA, ParkingAreaType.Ramp_GA_Large, ParkingAreaType.Ramp_GA_Medium, ParkingAreaType.Ramp_GA_Small,
                                                  ParkingAreaType.Ramp_Cargo, ParkingAreaType.Ramp_Mil_Cargo, ParkingAreaType.Ramp_Mil_Combat,
                                                  ParkingAreaType.Dock_GA})


                Case "Gates"
                    Me.mlstGateParkingAreas.AddRange({ParkingAreaType.Gate_Heavy, ParkingAreaType.Gate_Medium, ParkingAreaType.Gate_Small})


                Case "Ramp - GA"
                    Me.mlstGateParkingAreas.AddRange({ParkingAreaType.Ramp_GA, ParkingAreaType.Ramp_GA_Large, ParkingAreaType.Ramp_GA_Medium, ParkingAreaType.Ramp_GA_Small})

                Case "Ramp - Cargo"
                    Me.mlstGateParkingAreas.Add(ParkingAreaType.Ramp_Cargo)


                Case "Ramp - Military"
                    Me.mlstGateParkingAreas.AddRange({ParkingAreaType.Ramp_Mil_Cargo, ParkingAreaType.Ramp_Mil_Combat})


                Case "Dock - General Aviation"
                    Me.mlstGateParkingAreas.Add(ParkingAreaType.Dock_GA)
            End Select

        End If


        ' Nothing is filtered or redrawn until a type list exists.
        If Me.mcolGates IsNot Nothing AndAlso Me.mlstGateParkingAreas IsNot Nothing Then

            ' If both boxes are checked but no airline or type is chosen, no filter call runs and
            ' the previous filter stays in force.
            If Me.chkGateAirlineFilter.Checked AndAlso Me.chkGateTypeFilter.Checked Then

                'both filters, airline and gate type
                If Me.comboAirlines.SelectedItem IsNot Nothing Then
                    If Me.comboAirlines.SelectedItem.Airline IsNot Nothing Then
                        If Me.comboGateTypes.SelectedIndex > -1 Then

                            ' The airline match is a case-insensitive substring test on the gate
                            ' name. For example, the display name "abc" matches "Gate ABC 5" but
                            ' not "Gate 5".
                            mcolGates.ApplyFilter(Function(x As Gate) x.Name.ToUpper.Contains(Me.comboAirlines.SelectedItem.Airline.DisplayName.ToUpper) AndAlso Me.mlstGateParkingAreas.Contains(x.Type))

                        End If
                    End If
                End If

            ElseIf Me.chkGateAirlineFilter.Checked AndAlso Me.comboAirlines.SelectedItem IsNot Nothing AndAlso Me.comboAirlines.SelectedItem.Airline IsNot Nothing Then
                'airline filter only
                mcolGates.ApplyFilter(Function(x As Gate) x.Name.ToUpper.Contains(Me.comboAirlines.SelectedItem.Airline.DisplayName.ToUpper))

            ElseIf chkGateTypeFilter.Checked AndAlso Me.comboGateTypes.SelectedIndex > -1 Then
                'gate type filter only
                mcolGates.ApplyFilter(Function(x As Gate) Me.mlstGateParkingAreas.Contains(x.Type))

            Else
                ' Neither filter is usable, so every gate is shown again.
                Me.mcolGates.RemoveFilter()
            End If

            ' SetupGMap runs after every filter change so the map follows the filtered gates.
            Me.SetupGMap()
        End If

        If Me.cbGates.SelectedItem IsNot Nothing Then
            gSelectedGate = DirectCast(Me.cbGates.SelectedItem.Object, Gate)
            If gSelectedGate IsNot Nothing Then
                Me.lbGateAirlines.DataSource = gSelectedGate.AssignedAirlines
                Me.lbGateAirlines.DisplayMember = "DisplayName"

                If Me.mGMapOverlay IsNot Nothing Then
                    ' FirstOrDefault yields Nothing when no marker carries the selected gate, and
                    ' HighlightGateMarker then does nothing.
                    Dim gm As GMapMarker = Me.mGMapOverlay.Markers.Where(Function(x) CType(x.Tag, Object).Equals(Me.cbGates.SelectedItem.Object)).Select(Function(x) x).FirstOrDefault
                    Me.HighlightGateMarker(CType(gm, GMarkerGoogle))
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted fires only for user choices, so the selection set in code in
    ''' frmAptInfo_VisibleChanged does not reach this handler. The choice is saved only while the
    ''' type filter is on.
    ''' </summary>
    Private Sub comboGateTypes_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles comboGateTypes.SelectionChangeCommitted

        If Me.chkGateTypeFilter.Checked Then
            gAppDataMgr.SetValue("GateTypeFilterType", Me.comboGateTypes.SelectedItem, True)
        End If

        'initialize filter as necessary
        Me.ApplyGateFilters()

    End Sub

    ''' <summary>
    ''' Saves the airline's DisplayName, which frmAptInfo_VisibleChanged later assigns back through
    ''' SelectedValue.
    ''' </summary>
    Private Sub comboAirlines_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles comboAirlines.SelectionChangeCommitted

        If Me.chkGateAirlineFilter.Checked AndAlso Me.comboAirlines.SelectedItem IsNot Nothing AndAlso Me.comboAirlines.SelectedItem.Airline IsNot Nothing Then
            gAppDataMgr.SetValue("GateAirlineFilterType", Me.comboAirlines.SelectedItem.Airline.DisplayName, True)
        End If

        'initialize filter as necessary
        Me.ApplyGateFilters()

    End Sub

    ''' <summary>
    ''' Each time the form is shown, it repopulates for the airport, restores the saved filter
    ''' choices, and only then applies the filters.
    ''' </summary>
    Private Sub frmAptInfo_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

        If Me.Visible Then
            If Me.Airport IsNot Nothing Then
                PopulateForAirport(Me.Airport)
            End If
        End If

        If Me.Visible Then
            If Me.chkGateTypeFilter.Checked Then
                Dim strGateType As String = gAppDataMgr.GetValue("GateTypeFilterType", "")
                If Not String.IsNullOrEmpty(strGateType) Then
                    ' Setting the selection in code raises no SelectionChangeCommitted, which is
                    ' why ApplyGateFilters is called explicitly below.
                    Me.comboGateTypes.SelectedItem = strGateType
                End If
            End If

            If Me.chkGateAirlineFilter.Checked Then
                Dim strGateAirline As String = gAppDataMgr.GetValue("GateAirlineFilterType", "")
                If Not String.IsNullOrEmpty(strGateAirline) Then
                    ' The value is assigned only when the combo has items to match against.
                    If Me.comboAirlines.Items.Count > 0 Then
                        Me.comboAirlines.SelectedValue = strGateAirline
                    End If
                End If
            End If


            ' initialize filter as necessary
            If Me.chkGateTypeFilter.Checked OrElse Me.chkGateAirlineFilter.Checked Then ApplyGateFilters()
        End If

    End Sub

    ''' <summary>
    ''' Runs the same steps as a marker click, but starts from the combo instead of the map.
    ''' </summary>
    Private Sub cbGates_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbGates.SelectionChangeCommitted


        If Me.cbGates.SelectedItem IsNot Nothing Then
            If Me.cbGates.SelectedItem.Object IsNot Nothing Then
                gSelectedGate = DirectCast(Me.cbGates.SelectedItem.Object, Gate)

                Me.lbGateAirlines.DataSource = gSelectedGate.AssignedAirlines
                Me.lbGateAirlines.DisplayMember = "DisplayName"

                ' If no marker carries this gate, gm is Nothing and the highlight stays as it was.
                Dim gm As GMapMarker = Me.mGMapOverlay.Markers.Where(Function(x) CType(x.Tag, Object).Equals(Me.cbGates.SelectedItem.Object)).Select(Function(x) x).FirstOrDefault

                Me.HighlightGateMarker(CType(gm, GMarkerGoogle))

            End If
        End If

    End Sub

    Private Sub dgvILSs_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvILSs.CellDoubleClick
        'double clicking on the frequency of a ils should cause it to go into nav 1 or nav2 standby
        If gRadioStack Is Nothing Then Exit Sub

        'header row has no ils
        If e.RowIndex < 0 Then Exit Sub

        Dim row As DataGridViewRow = Me.dgvILSs.Rows(e.RowIndex)

        ' The frequency is read from column 1. An empty cell converts to 0, and the check below
        ' drops any frequency that is not positive.
        Dim sngILSFreq As Single = 0

        If row IsNot Nothing Then
            'selected row
            sngILSFreq = CType(row.Cells(1).Value, Single)

        End If

        If sngILSFreq <= 0 Then Exit Sub

        ' Channel 1 goes to the Nav1 standby; any other value, such as 2, goes to Nav2.
        If gRadioStack.ActiveNavChannel = 1 Then
            gRadioStack.Nav1StandbyFreq = sngILSFreq
        Else
            gRadioStack.Nav2StandbyFreq = sngILSFreq
        End If

    End Sub

End Class
