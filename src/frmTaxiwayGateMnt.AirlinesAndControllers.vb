' Runs the airline and controller pages of the taxiway and gate maintenance form, plus its
' map-source choice and stay-on-top toggle. Airline edits go through bsAirlines and the
' _blvAirlines view under it. A search steps through grid cells with wraparound, and a text filter
' matches four airline fields. Controllers for CurAirport stay in bsAptCtlrs until Save replaces
' that airport's user-defined set in FlightData, writes it out and rebuilds the airport's
' controllers. Options and the map choice are read from gAppDataMgr each time the form is shown
' and written back as they change.
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports Equin.ApplicationFramework
Imports System.Xml.Serialization
Imports System.IO.Path
Imports System.Runtime.CompilerServices

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    Dim CurPath As TaxiPath

    ''' <summary>
    ''' Filter text last applied. The filter lambda reads this field itself, not a copy, each time
    ''' the view evaluates it.
    ''' </summary>
    Dim LastFiltertext As String

    ''' <summary>
    ''' Declared As Object, so MapSourceChanged sets Mode and CacheLocation by late binding.
    ''' </summary>
    Dim OpenTileMapProvider As Object
    Dim GoogleMapProvider As Object
    Dim GoogleSatMapProvider As Object

    Dim gateTypes As List(Of ParkingAreaType)

    ''' <summary>
    ''' Finds the next matching cell, moving row by row from the cell after the current one, and
    ''' wraps to the top-left cell if nothing is found.
    ''' </summary>
    Private Sub Action_HandleSearch(ByVal sender As Object, ByVal e As Zuby.ADGV.AdvancedDataGridViewSearchToolBarSearchEventArgs) Handles adgAirlineToolbar.Search
        Dim Ascending As Boolean = True
        Dim iColumn As Integer = 0
        Dim iRow As Integer = 0
        Dim currentCell As DataGridViewCell

        ' Unless searching from the beginning, the search starts one column right of the current
        ' cell, or at column 0 of the next row after the last column. Example: with 4 columns and
        ' 10 rows, row 2 column 3 gives bCol True and bRow False, so the search starts at row 3,
        ' column 0.
        If Not e.FromBegin Then

            Dim bCol As Boolean = adgvAirlines.CurrentCell.ColumnIndex + 1 >= adgvAirlines.ColumnCount
            Dim bRow As Boolean = adgvAirlines.CurrentCell.RowIndex + 1 >= adgvAirlines.RowCount

            ' The very last cell has no next cell, so the search starts on the current one.
            If bCol AndAlso bRow Then
                iColumn = adgvAirlines.CurrentCell.ColumnIndex
                iRow = adgvAirlines.CurrentCell.RowIndex
            Else
                iColumn = IIf(bCol, 0, adgvAirlines.CurrentCell.ColumnIndex + 1)
                iRow = adgvAirlines.CurrentCell.RowIndex + IIf(bCol, 1, 0)
            End If

        End If

        'Define Column Name
        Dim ColumnName As String = ""
        If e.ColumnToSearch Is Nothing Then
            ColumnName = Nothing
        Else
            ColumnName = e.ColumnToSearch.Name
        End If

        currentCell = adgvAirlines.FindCell(e.ValueToSearch, ColumnName, iRow, iColumn, e.WholeWord, e.CaseSensitive)

        If (currentCell Is Nothing) Then

            ' Ascending is always True here, so a miss always restarts the search at row 0, column
            ' 0.
            If (Ascending) Then
                currentCell = adgvAirlines.FindCell(e.ValueToSearch, If(e.ColumnToSearch Is Nothing, Nothing, e.ColumnToSearch.Name), _
                                                             0, 0, e.WholeWord, e.CaseSensitive)
            End If

        End If

        ' If both passes miss, the current cell stays where it was.
        If Not currentCell Is Nothing Then

            adgvAirlines.CurrentCell = currentCell

        End If
    End Sub

    ''' <summary>
    ''' Raising FilterStringChanged sends both the Apply button and the Enter key through one
    ''' handler, which filters by the text box rather than by the grid's own filter string.
    ''' </summary>
    Private Sub btnApplyFilter_Click(sender As Object, e As EventArgs) Handles btnApplyFilter.Click
        adgvAirlines.TriggerFilterStringChanged()
    End Sub

    Private Sub adgvAirlines_FilterStringChanged(sender As Object, e As Zuby.ADGV.AdvancedDataGridView.FilterEventArgs) Handles adgvAirlines.FilterStringChanged
        Dim s As String = txtFilterStr.Text

        ' Empty text is ignored and the previous filter stays; only btnClearFilter removes it. The
        ' match is a case-insensitive substring on name, ICAO code, call sign or country, so "ba"
        ' matches any airline with "BA" in any of them.
        If bsAirlines.SupportsFiltering = True Then
            If Not String.IsNullOrEmpty(s) = True Then
                LastFiltertext = s

                _blvAirlines.ApplyFilter(Function(o As Airline) _
                                                 o.Name.ToLower.Contains(LastFiltertext.ToLower) =
                                                 True OrElse
                                                 o.ICAO_Code.ToLower.Contains(LastFiltertext.ToLower) =
                                                 True OrElse
                                                 o.CallSign.ToLower.Contains(LastFiltertext.ToLower) =
                                                 True OrElse
                                                 o.Country.ToLower.Contains(LastFiltertext.ToLower) =
                                                 True
                                                 )

                ' False: only the rows changed, not the columns, so the grid reloads just its
                ' rows.
                bsAirlines.ResetBindings(False)
            End If
        End If

    End Sub

    Private Sub btnOnTop_Click(sender As Object, e As EventArgs) Handles btnOnTop.Click
        ' The button's colour holds the toggle state: White is off and Lime is on.
        If btnOnTop.ForeColor = Color.White Then
            btnOnTop.ForeColor = Color.Lime
            Me.TopMost = True
        Else
            btnOnTop.ForeColor = Color.White
            Me.TopMost = False
        End If
        gAppDataMgr.SetBooleanValue(P2AAPPREG.ALWAYS_ON_TOP, Me.TopMost, True)
    End Sub

    ''' <summary>
    ''' The text box keeps its text, so Apply brings back the same filter.
    ''' </summary>
    Private Sub btnClearFilter_Click(sender As Object, e As EventArgs) Handles btnClearFilter.Click
        LastFiltertext = ""
        _blvAirlines.RemoveFilter()

        bsAirlines.ResetBindings(False)
    End Sub

    Private Sub txtFilterStr_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFilterStr.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnApplyFilter_Click(sender, New EventArgs)
        End If

    End Sub

    Private Sub btnAddCtlr_Click(sender As Object, e As EventArgs) Handles btnAddCtlr.Click
        ' Nothing is created when no airport is selected.
        If CurAirport IsNot Nothing Then
            ' Created by the context, as the controllers listed from the database are.
            Dim newCtlr As ATCController = mBaseDb.ATCControllers.Create()
            With newCtlr
                .Airport = CurAirport
                ' The user-defined controllers are kept and found by the airport's code.
                .AptICAO = CurAirport.ICAO_Code
                ' The new controller starts at the airport's position, with its spoken name and
                ' frequency 0 until it is edited in the grid.
                .Position = CurAirport.Position
                .Position_Latitude = CurAirport.Position_Latitude
                .Position_Longitude = CurAirport.Position_Longitude
                .Name = CurAirport.SpokenName
                .Frequency = 0
            End With
            Dim idx As Integer = bsAptCtlrs.Add(newCtlr)
            ' It joins FlightData's user-defined controllers at once; Save later replaces that
            ' airport's set with the grid contents.
            FlightData.AddUserDefinedCtlr(newCtlr)
        End If

    End Sub

    Private Sub btnDeleteCtlr_Click(sender As Object, e As EventArgs) Handles btnDeleteCtlr.Click
        ' Removes the controller only from the grid's list; FlightData keeps it until Save
        ' rebuilds the airport's set.
        bsAptCtlrs.RemoveCurrent()
    End Sub

    Private Sub btnSaveCtlrs_Click(sender As Object, e As EventArgs) Handles btnSaveCtlrs.Click
        If CurAirport IsNot Nothing Then

            ' Removing the airport's user-defined controllers first stops those added by
            ' btnAddCtlr from being listed twice and drops deleted ones.
            FlightData.RemoveUserDefinedCtlr(CurAirport.ICAO_Code)

            FlightData.AddUserDefinedCtlrs(bsAptCtlrs.List.Cast(Of ATCController).ToList)

            ' After writing, the airport reloads its controllers and the list for its code is
            ' sorted, in that order.
            Dim res = FlightData.SaveUserCtlrs
            CurAirport.InitCtlrs(False)
            FlightData.SortCtlrs(CurAirport.ICAO_Code)
        End If
    End Sub

    Private Sub btnDeleteAirline_Click(sender As Object, e As EventArgs) Handles btnDeleteAirline.Click
        If adgvAirlines.CurrentRow Is Nothing Then Exit Sub
        ' The grid row index is used as the binding-source index, which holds while the grid shows
        ' bsAirlines in its own order.
        Dim curRowRec = bsAirlines.Item(adgvAirlines.CurrentRow.Index)
        If curRowRec IsNot Nothing Then
            bsAirlines.Remove(curRowRec)
            bsAirlines.ResetBindings(False)
        End If

    End Sub

    Private Sub btnAddAirline_Click(sender As Object, e As EventArgs) Handles btnAddAirline.Click
        Dim newRec As New Airline
        ' New airlines go at the top, and Position 0 selects them so they can be edited at once.
        ' The airline goes to the view itself, which adds it to the list under it: the binding
        ' source holds the view's ObjectView items, not airlines.
        bsAirlines.List.Insert(0, newRec)
        bsAirlines.ResetBindings(False)

        bsAirlines.Position = 0

    End Sub

    Private Sub frmTaxiwayGateMnt_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

        If Me.Visible Then
            ' Each time the form is shown, the four options and the map choice are reloaded. Their
            ' keys join the app subkey, "TaxiwayGateMnt" and the option name with gQSep; options
            ' default to False.
            chkOverwriteGatesAtModifiedAirports.Checked = gAppDataMgr.GetBooleanValue(gAppDataMgrSubKeyApp & gQSep & "TaxiwayGateMnt" & gQSep & "OverwriteGatesAtModifiedAirports", False)
            chkOverwriteTaxiwaysAtModifiedAirports.Checked = gAppDataMgr.GetBooleanValue(gAppDataMgrSubKeyApp & gQSep & "TaxiwayGateMnt" & gQSep & "OverwriteTaxiwaysAtModifiedAirports", False)
            chkMarkAirportsAsUnmodified.Checked = gAppDataMgr.GetBooleanValue(gAppDataMgrSubKeyApp & gQSep & "TaxiwayGateMnt" & gQSep & "MarkAirportsAsUnmodified", False)
            chkImportMkRWNewAirports.Checked = gAppDataMgr.GetBooleanValue(gAppDataMgrSubKeyApp & gQSep & "TaxiwayGateMnt" & gQSep & "ImportMkRWNewAirports", False)
            ' Setting SelectedItem raises SelectedIndexChanged when the selection changes, which
            ' applies the provider and stores the same value back.
            cbTaxiMntMapSource.SelectedItem = gAppDataMgr.GetValue(gAppDataMgrSubKeyApp & gQSep & "TaxiwayGateMnt" & gQSep & "MapSelection", "")
        End If
    End Sub

    Private Sub cbTaxiMntMapSource_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTaxiMntMapSource.SelectedIndexChanged
        MapSourceChanged(cbTaxiMntMapSource.SelectedItem)
    End Sub

    ''' <summary>
    ''' A name other than the three listed sets no provider, but the global mode is still set and
    ''' the name is still stored.
    ''' </summary>
    Private Sub MapSourceChanged(resp As String)

        Select Case resp
            Case "Street Map"
                ' Mode and cache location are set only when the street provider exists;
                ' GMapSetMapProvider is called either way.
                If OpenTileMapProvider IsNot Nothing Then
                    OpenTileMapProvider.Mode = AccessMode.ServerOnly
                    OpenTileMapProvider.CacheLocation = gMapCacheDirO
                End If

                GMapSetMapProvider(GMap1, OpenTileMapProvider)

            Case "Google Terrain"
                GMapSetMapProvider(GMap1, GoogleMapProvider)
            Case "Google"
                GMapSetMapProvider(GMap1, GoogleSatMapProvider)
        End Select

        Singleton(Of GMaps).Instance.Mode = AccessMode.ServerOnly
        gAppDataMgr.SetValue(gAppDataMgrSubKeyApp & gQSep & "TaxiwayGateMnt" & gQSep & "MapSelection", resp, True)

    End Sub

    Private Sub dgCtlrs_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles dgCtlrs.CellValidated
        ' Column 2 is taken as the frequency column. Its value goes through longFreq into the
        ' current controller, so this relies on the current row being the one just validated.
        If e.ColumnIndex = 2 Then
            Dim frq = longFreq(dgCtlrs.CurrentCell.Value)
            CType(Me.bsAptCtlrs.Current, ATCController).Frequency = frq
        End If

    End Sub

End Class
