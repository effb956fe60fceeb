Imports GMap.NET

''' <summary>
''' Handlers of the Save-Load tab, the airspace tab and the import options. The file import and
''' export routines they call (DoImportFromFile, DoExportTaxiways) are declared here as partial
''' methods and stand in frmTaxiwayGateMnt.FileImportExport.vb. The files have no extension: the backup routines
''' they use (frmTaxiwayGateMnt.TaxiwayGateFiles.vb) refuse any other.
''' </summary>
Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    Partial Private Sub DoImportFromFile(importPath As String)
    End Sub

    Partial Private Sub DoExportTaxiways(exportPath As String)
    End Sub

#Region "Save-Load tab"

    ''' <summary>
    ''' The import/export state DoImportFromFile and DoExportTaxiways read: what is moved and the
    ''' airport it belongs to. False when no airport is loaded.
    ''' </summary>
    Private Function PrepareFileTransfer(mode As Integer) As Boolean
        If CurAirport Is Nothing Then
            MsgBox(My.Resources.msgNoSelectedAirport, MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle))
            Return False
        End If
        importMode = mode
        selectedAirportFolder = CurAirport.ICAO_Code
        Return True
    End Function

    Private Sub btnSaveAptTaxiways_Click(sender As Object, e As EventArgs) Handles btnSaveAptTaxiways.Click
        If Not PrepareFileTransfer(IMPORT_TAXIWAYS) Then Exit Sub
        dlgSaveFile.FileName = CurAirport.ICAO_Code & "_Taxiways"
        dlgSaveFile.Filter = "All files (*.*)|*.*"
        If dlgSaveFile.ShowDialog(Me) = DialogResult.OK Then DoExportTaxiways(dlgSaveFile.FileName)
    End Sub

    Private Sub btnSaveAptGates_Click(sender As Object, e As EventArgs) Handles btnSaveAptGates.Click
        If Not PrepareFileTransfer(IMPORT_GATES) Then Exit Sub
        dlgSaveFile.FileName = CurAirport.ICAO_Code & "_Gates"
        dlgSaveFile.Filter = "All files (*.*)|*.*"
        If dlgSaveFile.ShowDialog(Me) = DialogResult.OK Then DoExportTaxiways(dlgSaveFile.FileName)
    End Sub

    Private Sub btnLoadAirportTaxiways_Click(sender As Object, e As EventArgs) Handles btnLoadAirportTaxiways.Click
        If Not PrepareFileTransfer(IMPORT_TAXIWAYS) Then Exit Sub
        dlgOpenFile.FileName = ""
        dlgOpenFile.Filter = "All files (*.*)|*.*"
        If dlgOpenFile.ShowDialog(Me) = DialogResult.OK Then DoImportFromFile(dlgOpenFile.FileName)
    End Sub

    Private Sub btnLoadAirportGates_Click(sender As Object, e As EventArgs) Handles btnLoadAirportGates.Click
        If Not PrepareFileTransfer(IMPORT_GATES) Then Exit Sub
        dlgOpenFile.FileName = ""
        dlgOpenFile.Filter = "All files (*.*)|*.*"
        If dlgOpenFile.ShowDialog(Me) = DialogResult.OK Then DoImportFromFile(dlgOpenFile.FileName)
    End Sub

#End Region

#Region "Airspace tab"

    ''' <summary>Save: the edits made to the centre controllers in the grid.</summary>
    Private Sub btnSaveARTCC_Click(sender As Object, e As EventArgs) Handles btnSaveARTCC.Click
        dgvARTCCCtlrs.EndEdit()
        bsARTCCtlrs.EndEdit()
        Cursor = Cursors.WaitCursor
        Try
            mBaseDb.SaveChanges()
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>Show Apt Air.: the airspaces of the loaded airport's controllers on the map.</summary>
    Private Sub btnShowAirportAirspace_Click(sender As Object, e As EventArgs) Handles btnShowAirportAirspace.Click
        If CurAirport Is Nothing OrElse CurAirport.ATCControllers Is Nothing Then Exit Sub
        ShowControllerAirspaces(CurAirport.ATCControllers.ToList)
    End Sub

    ''' <summary>
    ''' Show ARTCC Airspace: the centre controller selected in the grid, or every centre, with its
    ''' airspace and a label (a click on the label lists the controllers of that airspace).
    ''' </summary>
    Private Sub btnShowARTCCAirspace_Click(sender As Object, e As EventArgs) Handles btnShowARTCCAirspace.Click
        Dim ctlrs As List(Of ATCController)
        Dim cur As ATCController = TryCast(bsARTCCtlrs.Current, ATCController)
        If cur IsNot Nothing Then
            ctlrs = New List(Of ATCController) From {cur}
        Else
            ctlrs = mBaseDb.ATCControllers.Where(Function(c) c.Type = ATCControllerType.Center AndAlso c.Airspaces.Count > 0).ToList
        End If
        ShowControllerAirspaces(ctlrs)
    End Sub

    Private Sub ShowControllerAirspaces(ctlrs As List(Of ATCController))
        GMapClearOverlay(GMap1, overlayAdditional)
        For Each ctlr As ATCController In ctlrs
            If ctlr.Airspaces Is Nothing OrElse ctlr.Airspaces.Count = 0 Then Continue For
            For Each asp As Airspace In ctlr.Airspaces
                DrawAirspaceArcs(asp, overlayAdditional)
            Next
            Dim first As BoundaryPoint = ctlr.Airspaces(0).BoundaryPoints.FirstOrDefault
            If first IsNot Nothing Then
                Dim lbl As New GMapTextRectangle(first.Position.GMapPoint, ctlr.Name, GMapGetFont(GMap1), Brushes.Blue) With {.Tag = ctlr}
                GMapAddMarkerToOverlay(GMap1, overlayAdditional, lbl)
            End If
        Next
        tabsMain.SelectedTab = tabMap
        GMapRefresh(GMap1)
    End Sub

#End Region

#Region "Import options"
    ' Kept under the keys the form's Load reads them with, and set in the flags the importers read.

    Private Sub chkOverwriteGatesAtModifiedAirports_CheckedChanged(sender As Object, e As EventArgs) Handles chkOverwriteGatesAtModifiedAirports.CheckedChanged
        mOverwriteGatesAtModifiedAirports = chkOverwriteGatesAtModifiedAirports.Checked
        gAppDataMgr.SetBooleanValue(gAppDataMgrSubKeyApp & gQSep & "TaxiwayGateMnt" & gQSep & "OverwriteGatesAtModifiedAirports", chkOverwriteGatesAtModifiedAirports.Checked, True)
    End Sub

    Private Sub chkOverwriteTaxiwaysAtModifiedAirports_CheckedChanged(sender As Object, e As EventArgs) Handles chkOverwriteTaxiwaysAtModifiedAirports.CheckedChanged
        mOverwriteTaxiwaysAtModifiedAirports = chkOverwriteTaxiwaysAtModifiedAirports.Checked
        gAppDataMgr.SetBooleanValue(gAppDataMgrSubKeyApp & gQSep & "TaxiwayGateMnt" & gQSep & "OverwriteTaxiwaysAtModifiedAirports", chkOverwriteTaxiwaysAtModifiedAirports.Checked, True)
    End Sub

    Private Sub chkMarkAirportsAsUnmodified_CheckedChanged(sender As Object, e As EventArgs) Handles chkMarkAirportsAsUnmodified.CheckedChanged
        mMarkAirportsAsUnmodified = chkMarkAirportsAsUnmodified.Checked
        gAppDataMgr.SetBooleanValue(gAppDataMgrSubKeyApp & gQSep & "TaxiwayGateMnt" & gQSep & "MarkAirportsAsUnmodified", chkMarkAirportsAsUnmodified.Checked, True)
    End Sub

    Private Sub chkImportMkRWNewAirports_CheckedChanged(sender As Object, e As EventArgs) Handles chkImportMkRWNewAirports.CheckedChanged
        mImportMkRWNewAirports = chkImportMkRWNewAirports.Checked
        gAppDataMgr.SetBooleanValue(gAppDataMgrSubKeyApp & gQSep & "TaxiwayGateMnt" & gQSep & "ImportMkRWNewAirports", chkImportMkRWNewAirports.Checked, True)
    End Sub

#End Region

End Class
