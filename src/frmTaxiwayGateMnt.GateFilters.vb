' Handles the gate panel of the taxiway and gate form: it fills the airline checklist from a
' search or from favourites, and decides which of the current airport's gates get map markers
' based on the filter checkboxes and combo boxes. mDisplayedGateList holds the gates that
' currently have markers. mcurGate is the selected gate, and it keeps its marker when the others
' are cleared. sCurGateType caches the gate-type selection so mListOfParkingAreas is only rebuilt
' when that selection changes. Markers are always cleared through the old mDisplayedGateList
' before a new filtered list replaces it.
Imports System.IO
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These mirror the two filter checkboxes and are written to gAppDataMgr each time a checkbox
    ''' changes.
    ''' </summary>
    Private mbShowGateAirlines, mbShowGateTypes As Boolean

    ''' <summary>
    ''' The selected gate: ClearDisplayedGates leaves its marker on the map, and UpdateGateDisplay
    ''' relinks it after refiltering.
    ''' </summary>
    Private mcurGate As Gate

    ''' <summary>
    ''' these are the gates that are currently being displayed and editted
    ''' </summary>
    ''' <remarks></remarks>
    Private mDisplayedGateList As New List(Of Gate)
    Private sCurAirportCode As String
    ''' <summary>
    ''' List of Parking Area Types to display based on the current selection in comboGateTypes
    ''' </summary>
    ''' <remarks></remarks>
    Private mListOfParkingAreas As List(Of ParkingAreaType)
    ''' <summary>
    ''' This is the gate-type selection that mListOfParkingAreas was last built for, so choosing the
    ''' same type again skips the rebuild.
    ''' </summary>
    Private sCurGateType As String

    ''' <summary>
    ''' Only the Return key triggers a search. The airline checklist is rebuilt from all airlines or
    ''' from GetFavoriteAirlines, depending on chkSearchAllAirlines, and then re-checked against the
    ''' current gate.
    ''' </summary>
    Private Sub txtGateAirlineSearchTerm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGateAirlineSearchTerm.KeyDown
        Dim lstAirlines, lstFound As List(Of Airline)
        Dim oCurGate As Object

        If e.KeyCode = Keys.Return Then
            If chkSearchAllAirlines.Checked Then
                lstAirlines = modP2ADataGlobal.Airlines.ToList()
            Else
                lstAirlines = GetFavoriteAirlines()
            End If
            Dim sSearchTerm As String = txtGateAirlineSearchTerm.Text
            ' Distinct runs after SelectAirline, so two source airlines that select to the same
            ' result appear only once in the checklist.
            lstFound = lstAirlines.Where(Function(al) AirlineMatchesSearchTerm(al, sSearchTerm)).Select(Function(al) SelectAirline(al)).Distinct().ToList()
            chklbGateAirlines.Items.Clear()
            chklbGateAirlines.Items.AddRange(lstFound.ToArray())
            If bsGates.Current IsNot Nothing Then
                oCurGate = bsGates.Current
                ' Every check is cleared first so that only the items matched in the loop below
                ' end up checked.
                For i As Integer = 0 To chklbGateAirlines.Items.Count - 1
                    chklbGateAirlines.SetItemChecked(i, False)
                Next
                For Each oAirline As Object In CallByName(oCurGate, "", CallType.Get)
                    ' An airline of the gate that the search filtered out gives -1 and is skipped
                    ' rather than added.
                    Dim iIndex As Integer = chklbGateAirlines.Items.IndexOf(oAirline)
                    If iIndex > -1 Then
                        chklbGateAirlines.SetItemChecked(iIndex, True)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' With an airport loaded, the airport is refreshed and the previously current gate is looked
    ''' up again by IndexOf. Without an airport, the checklist simply falls back to the favourite
    ''' airlines.
    ''' </summary>
    Private Sub btnClearGateAirlineFilter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClearGateAirlineFilter.Click
        Dim oCurGate As Object = bsGates.Current
        If CurAirport IsNot Nothing Then
            RefreshCurAirport()
            If oCurGate IsNot Nothing Then
                bsGates.Position = bsGates.IndexOf(oCurGate)
            End If
        Else
            Dim lstAirlines As List(Of Airline) = GetFavoriteAirlines()
            chklbGateAirlines.Items.Clear()
            chklbGateAirlines.Items.AddRange(lstAirlines.ToArray())
        End If
    End Sub

    ''' <summary>
    ''' The airport's assigned airlines come first, then favourites that are not already present;
    ''' Except also drops repeated favourites. The final OrderBy is stable, so airlines with equal
    ''' AirlineSortKey keep that assigned-before-favourite order.
    ''' </summary>
    Private Function GetFavoriteAirlines() As List(Of Airline)
        Dim arrFavorites As Airline() = FlightData.FavoriteAirlines.OrderBy(Function(al) FavoriteAirlineSortKey(al)).ToArray()
        Dim lstAirlines As New List(Of Airline)
        If CurAirport IsNot Nothing Then
            lstAirlines.AddRange(CurAirport.AssignedAirlines)
        End If
        lstAirlines.AddRange(arrFavorites.Except(lstAirlines))
        Return lstAirlines.OrderBy(Function(al) AirlineSortKey(al)).ToList()
    End Function

    ''' <summary>
    ''' Does nothing while the gates are hidden; ShowGates and HideGates set the flag that
    ''' btnShowHideGates toggles on.
    ''' </summary>
    Private Sub UpdateGateDisplay()
        If _GatesDisplayed Then
            ' The parking-area list is rebuilt only when the combo selection differs from the
            ' cached sCurGateType; otherwise the previous list is reused.
            If comboGateTypes.SelectedItem <> sCurGateType Then
                sCurGateType = CStr(comboGateTypes.SelectedItem)
                mListOfParkingAreas = New List(Of ParkingAreaType)
                Select Case comboGateTypes.SelectedItem
                    Case ""
                        mListOfParkingAreas.AddRange({ParkingAreaType.Gate_Heavy, ParkingAreaType.Gate_Medium, ParkingAreaType.Gate_Small, ParkingAreaType.Ramp_GA, ParkingAreaType.Ramp_GA_Large, ParkingAreaType.Ramp_GA_Medium, ParkingAreaType.Ramp_GA_Small, ParkingAreaType.Ramp_Cargo, ParkingAreaType.Ramp_Mil_Cargo, ParkingAreaType.Ramp_Mil_Combat, ParkingAreaType.Dock_GA})
                    Case ""
                        mListOfParkingAreas.AddRange({ParkingAreaType.Gate_Heavy, ParkingAreaType.Gate_Medium, ParkingAreaType.Gate_Small})
                    Case ""
                        mListOfParkingAreas.AddRange({ParkingAreaType.Ramp_GA, ParkingAreaType.Ramp_GA_Large, ParkingAreaType.Ramp_GA_Medium, ParkingAreaType.Ramp_GA_Small})
                    Case ""
                        mListOfParkingAreas.Add(ParkingAreaType.Ramp_Cargo)
                    Case ""
                        mListOfParkingAreas.AddRange({ParkingAreaType.Ramp_Mil_Cargo, ParkingAreaType.Ramp_Mil_Combat})
                    Case ""
                        mListOfParkingAreas.Add(ParkingAreaType.Dock_GA)
                End Select
            End If
            ' This must run before mDisplayedGateList is replaced, because it removes markers by
            ' walking the old list.
            ClearDisplayedGates()
            ' While no gate-type selection has produced a list, no gates are shown at all.
            If mListOfParkingAreas IsNot Nothing Then
                ' The list starts empty so that when no branch below applies, every marker stays
                ' cleared.
                mDisplayedGateList = New List(Of Gate)
                ' Precedence: the assigned-gates checkbox wins, then both filters together, then
                ' the airline filter alone, then the type filter alone. Each branch also needs its
                ' combo selections, or the list stays empty.
                If chkShowAssignedGates.Checked Then
                    If comboGateTypes.SelectedIndex > -1 Then
                        mDisplayedGateList = CurAirport.GateList.Where(AddressOf IsAssignedGateOfSelectedType).ToList()
                    End If
                ElseIf chkGateAirlineFilter.Checked AndAlso chkGateTypeFilter.Checked Then
                    If comboAirlines.SelectedItem IsNot Nothing AndAlso comboAirlines.SelectedItem IsNot Nothing AndAlso comboGateTypes.SelectedIndex > -1 Then
                        mDisplayedGateList = CurAirport.GateList.Where(AddressOf IsGateOfSelectedAirlineAndType).ToList()
                    End If
                ElseIf chkGateAirlineFilter.Checked AndAlso comboAirlines.SelectedItem IsNot Nothing AndAlso comboAirlines.SelectedItem IsNot Nothing Then
                    mDisplayedGateList = CurAirport.GateList.Where(AddressOf IsGateOfSelectedAirline).ToList()
                ElseIf chkGateTypeFilter.Checked AndAlso comboGateTypes.SelectedIndex > -1 Then
                    mDisplayedGateList = CurAirport.GateList.Where(AddressOf IsGateOfSelectedType).ToList()
                End If
                For Each oGate As Gate In mDisplayedGateList
                    Dim oMarker As GMarkerGoogle = AddGateMarker(oGate)
                Next
                ' The selected gate kept its marker through ClearDisplayedGates, so it is relinked
                ' here even if the new filter excludes it.
                If mcurGate IsNot Nothing Then
                    LinkGateData(mcurGate)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every gate except mcurGate loses its marker, but the list is emptied completely, so the
    ''' selected gate is no longer counted as displayed.
    ''' </summary>
    Private Sub ClearDisplayedGates()
        For Each oGate As Gate In mDisplayedGateList
            If Not oGate.Equals(mcurGate) Then
                RemoveGateMarker(oGate)
            End If
        Next
        mDisplayedGateList.Clear()
    End Sub

    Private Sub comboAirlines_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles comboAirlines.SelectionChangeCommitted
        UpdateGateDisplay()
    End Sub

    Private Sub comboGateTypes_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles comboGateTypes.SelectionChangeCommitted
        UpdateGateDisplay()
    End Sub

    ''' <summary>
    ''' Unchecking clears all markers straight away, even if the gate-type filter is still checked;
    ''' checking it re-runs the whole filter.
    ''' </summary>
    Private Sub chkGateAirlineFilter_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkGateAirlineFilter.CheckedChanged
        mbShowGateAirlines = chkGateAirlineFilter.Checked
        gAppDataMgr.SetBooleanValue(P2AAPPREG.FILTER_GATE_BY_AIRLINE, mbShowGateAirlines, True)
        If mbShowGateAirlines Then
            UpdateGateDisplay()
        Else
            ClearDisplayedGates()
        End If
    End Sub

    ''' <summary>
    ''' This mirrors the airline filter: unchecking clears every marker regardless of the airline
    ''' filter's state.
    ''' </summary>
    Private Sub chkGateTypeFilter_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkGateTypeFilter.CheckedChanged
        mbShowGateTypes = chkGateTypeFilter.Checked
        gAppDataMgr.SetBooleanValue(P2AAPPREG.FILTER_GATE_BY_GATE_TYPE, mbShowGateTypes, True)
        If mbShowGateTypes Then
            UpdateGateDisplay()
        Else
            ClearDisplayedGates()
        End If
    End Sub

    Private Sub chkHightlightTaxiway_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkHightlightTaxiway.CheckedChanged
        If chkHightlightTaxiway.Checked Then
            HighlightCurrentTaxiwayPoints()
        Else
            UnHighlightCurrentTaxiwayPoints()
        End If
    End Sub

    ''' <summary>
    ''' The previous gate is unselected before the newly chosen one is linked, so only one gate is
    ''' shown as selected.
    ''' </summary>
    Private Sub ComboGates_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboGates.SelectionChangeCommitted
        UnselectGate(mcurGate)
        Dim oMarker As GMarkerGoogle = LinkGateData(CType(ComboGates.SelectedItem, Gate))
    End Sub

    ''' <summary>
    ''' Both checking and unchecking re-run the filter, since this checkbox takes precedence over
    ''' the other filters.
    ''' </summary>
    Private Sub chkShowAssignedGates_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowAssignedGates.CheckedChanged
        UpdateGateDisplay()
    End Sub

    ''' <summary>
    ''' This toggles on _GatesDisplayed, which gates UpdateGateDisplay as well.
    ''' </summary>
    Private Sub btnShowHideGates_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShowHideGates.Click
        If _GatesDisplayed Then
            HideGates()
        Else
            ShowGates()
        End If
    End Sub


End Class
