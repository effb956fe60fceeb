' Lets the user pick a destination folder and an on/off export flag for each target, and keeps
' each choice in step across a label or check box on the form, a module-level global where one
' exists, and a named entry written through gAppDataMgr. On load the form reads every stored path
' and flag back, with empty paths and unchecked exports as defaults, except that overwrite and
' SIDSTAR export default to on. It also fills the base file name from FlightPlan when one was
' supplied. After that, each folder button and each check box writes its new value straight back
' to the store, so choices persist without a separate save step. The key string a handler saves
' under must match the one frmFPExport_Load reads, or the choice is not restored on the next open.
Partial Public Class frmFPExport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Same pattern for every folder button below: the dialog opens with the new-folder button
    ''' enabled, and only an OK result changes anything, so cancelling leaves the label, global and
    ''' stored path as they were. Since dlgFolders is one instance shared by all these buttons and
    ''' nothing here resets SelectedPath, the dialog starts at whichever folder was picked last,
    ''' even if that was for another target.
    ''' </summary>
    Private Sub btnFlightFactorFltPlanPath_Click(sender As Object, e As EventArgs) Handles btnFlightFactorFltPlanPath.Click
        dlgFolders.ShowNewFolderButton = True
        If dlgFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Label first, then the global copied from the label, so both hold the identical
            ' string that is then persisted.
            lblFlightFactorFltPlanPath.Text = dlgFolders.SelectedPath
            gFlightFactorFltPlanPath = lblFlightFactorFltPlanPath.Text
            ' Saved under the same key that frmFPExport_Load reads back into this label and
            ' global.
            gAppDataMgr.SetValue("FlightFactorFltPlanPath", gFlightFactorFltPlanPath, True)
        End If
    End Sub

    Private Sub btnGTNFltPlanPath_Click(sender As Object, e As EventArgs) Handles btnGTNFltPlanPath.Click
        dlgFolders.ShowNewFolderButton = True
        If dlgFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblGTNFltPlanPath.Text = dlgFolders.SelectedPath
            gGTNFltPlanPath = lblGTNFltPlanPath.Text
            ' Only the folder is stored here; GTNExcludeLatLon is a separate flag kept by its own
            ' check box.
            gAppDataMgr.SetValue("GTNFltPlanPath", gGTNFltPlanPath, True)
        End If
    End Sub

    Private Sub btnUFMCFltPlanPath_Click(sender As Object, e As EventArgs) Handles btnUFMCFltPlanPath.Click
        dlgFolders.ShowNewFolderButton = True
        If dlgFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblUFMCFltPlanPath.Text = dlgFolders.SelectedPath
            gUFMCFltPlanPath = lblUFMCFltPlanPath.Text
            ' Key UFMCFltPlanPath pairs with the UFMCExport flag; the two are stored
            ' independently, so a path can be kept while export is off.
            gAppDataMgr.SetValue("UFMCFltPlanPath", gUFMCFltPlanPath, True)
        End If
    End Sub

    Private Sub btnxFMCFltPlanPath_Click(sender As Object, e As EventArgs) Handles btnxFMCFltPlanPath.Click
        dlgFolders.ShowNewFolderButton = True
        If dlgFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblxFMCFltPlanPath.Text = dlgFolders.SelectedPath
            gxFMCFltPlanPath = lblxFMCFltPlanPath.Text
            gAppDataMgr.SetValue("xFMCFltPlanPath", gxFMCFltPlanPath, True)
        End If
    End Sub

    Private Sub btnTextLineFltPlanPath_Click(sender As Object, e As EventArgs) Handles btnTextLineFltPlanPath.Click
        dlgFolders.ShowNewFolderButton = True
        If dlgFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblTextLineFltPlanPath.Text = dlgFolders.SelectedPath
            gTextLineFltPlanPath = lblTextLineFltPlanPath.Text
            ' Stored as a folder like the others; how the chosen folder is used when exporting is
            ' decided outside this form.
            gAppDataMgr.SetValue("TextLineFltPlanPath", gTextLineFltPlanPath, True)
        End If
    End Sub

    Private Sub btnTFDiFltPlanPath_Click(sender As Object, e As EventArgs) Handles btnTFDiFltPlanPath.Click
        dlgFolders.ShowNewFolderButton = True
        If dlgFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblTFDiFltPlanPath.Text = dlgFolders.SelectedPath
            gTFDiFltPlanPath = lblTFDiFltPlanPath.Text
            gAppDataMgr.SetValue("TFDiFltPlanPath", gTFDiFltPlanPath, True)
        End If
    End Sub

    Private Sub btnPMDGFltPlanPath_Click(sender As Object, e As EventArgs) Handles btnPMDGFltPlanPath.Click
        dlgFolders.ShowNewFolderButton = True
        If dlgFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblPMDGFltPlanPath.Text = dlgFolders.SelectedPath
            gPMDGFltPlanPath = lblPMDGFltPlanPath.Text
            gAppDataMgr.SetValue("PMDGFltPlanPath", gPMDGFltPlanPath, True)
        End If
    End Sub

    ''' <summary>
    ''' Saved under FFA320FltPlanPath, the key frmFPExport_Load reads, so the button's own name
    ''' plays no part in restoring the value.
    ''' </summary>
    Private Sub btnFFA3320FltPlanPath_Click(sender As Object, e As EventArgs) Handles btnFFA3320FltPlanPath.Click
        dlgFolders.ShowNewFolderButton = True
        If dlgFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblFFA320FltPlanPath.Text = dlgFolders.SelectedPath
            gFFA320FltPlanPath = lblFFA320FltPlanPath.Text
            gAppDataMgr.SetValue("FFA320FltPlanPath", gFFA320FltPlanPath, True)
        End If
    End Sub

    ''' <summary>
    ''' This folder has its own global and key, separate from the FFA320FltPlanPath entry, so the
    ''' two can point at different folders.
    ''' </summary>
    Private Sub btnFFA3320NAVFltPlanPath_Click(sender As Object, e As EventArgs) Handles btnFFA3320NAVFltPlanPath.Click
        dlgFolders.ShowNewFolderButton = True
        If dlgFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblFFA320NAVFltPlanPath.Text = dlgFolders.SelectedPath
            gFFA320NAVFltPlanPath = lblFFA320NAVFltPlanPath.Text
            gAppDataMgr.SetValue("FFA320NAVFltPlanPath", gFFA320NAVFltPlanPath, True)
        End If
    End Sub

    Private Sub btnFS9FLtPlanPath_Click(sender As Object, e As EventArgs) Handles btnFS9FLtPlanPath.Click
        dlgFolders.ShowNewFolderButton = True
        If dlgFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblFS9FltPlanPath.Text = dlgFolders.SelectedPath
            gFS9FltPlanPath = lblFS9FltPlanPath.Text
            gAppDataMgr.SetValue("FS9FltPlanPath", gFS9FltPlanPath, True)
        End If
    End Sub

    Private Sub btnFlt1FltPlanPath_Click(sender As Object, e As EventArgs) Handles btnFlt1FltPlanPath.Click
        dlgFolders.ShowNewFolderButton = True
        If dlgFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblFlt1FltPlanPath.Text = dlgFolders.SelectedPath
            gFlt1FltPlanPath = lblFlt1FltPlanPath.Text
            gAppDataMgr.SetValue("Flt1FltPlanPath", gFlt1FltPlanPath, True)
        End If
    End Sub

    ''' <summary>
    ''' The label is lbliFlyRoutePath but the global and key use iFlyFltPlanPath; frmFPExport_Load
    ''' reads that same key back into this label.
    ''' </summary>
    Private Sub btniFlyRoutePath_Click(sender As Object, e As EventArgs) Handles btniFlyRoutePath.Click
        dlgFolders.ShowNewFolderButton = True
        If dlgFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            lbliFlyRoutePath.Text = dlgFolders.SelectedPath
            giFlyFltPlanPath = lbliFlyRoutePath.Text
            gAppDataMgr.SetValue("iFlyFltPlanPath", giFlyFltPlanPath, True)
        End If
    End Sub

    ''' <summary>
    ''' Must be assigned before the form loads for the base file name to be filled in;
    ''' frmFPExport_Load reads it once.
    ''' </summary>
    Public Property FlightPlan As FltPlan

    Private Sub frmFPExport_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Joins the two airport codes with an arrow, e.g. departure KJFK and destination EGLL give
        ' KJFK->EGLL. When FlightPlan is Nothing the text box keeps whatever text it already had;
        ' when it is set, both DepartureAirport and DestinationAirport must be non-Nothing for
        ' this line to run.
        If FlightPlan IsNot Nothing Then txtBaseFileName.Text = FlightPlan.DepartureAirport.ICAO_Code & "->" & FlightPlan.DestinationAirport.ICAO_Code

        ' Each path is read with an empty-string default, stored in its global, then shown in its
        ' label, so a target never configured gets a blank global and a blank label rather than an
        ' error.
        gFSXFltPlanPath = gAppDataMgr.GetValue("FSXFltPlanPath", "")
        lblFSXFltPlanPath.Text = gFSXFltPlanPath

        gP3DFltPlanPath = gAppDataMgr.GetValue("P3DFltPlanPath", "")
        lblP3DFltPlanPath.Text = gP3DFltPlanPath

        gMSFSFltPlanPath = gAppDataMgr.GetValue("MSFSFltPlanPath", "")
        lblMSFSFltPlanPath.Text = gMSFSFltPlanPath

        ' X-Plane 10 and 11 keep separate keys and globals, so each can point at a different
        ' folder.
        gXPlane10FltPlanPath = gAppDataMgr.GetValue("XPlane10FltPlanPath", "")
        lblXPlane10FltPlanPath.Text = gXPlane10FltPlanPath

        gXPlane11FltPlanPath = gAppDataMgr.GetValue("XPlane11FltPlanPath", "")
        lblXPlane11FltPlanPath.Text = gXPlane11FltPlanPath

        gAerosoftFltPlanPath = gAppDataMgr.GetValue("AerosoftFltPlanPath", "")
        lblAerosoftFltPlanPath.Text = gAerosoftFltPlanPath

        gFlightFactorFltPlanPath = gAppDataMgr.GetValue("FlightFactorFltPlanPath", "")
        lblFlightFactorFltPlanPath.Text = gFlightFactorFltPlanPath

        gGTNFltPlanPath = gAppDataMgr.GetValue("GTNFltPlanPath", "")
        lblGTNFltPlanPath.Text = gGTNFltPlanPath

        gUFMCFltPlanPath = gAppDataMgr.GetValue("UFMCFltPlanPath", "")
        lblUFMCFltPlanPath.Text = gUFMCFltPlanPath

        gxFMCFltPlanPath = gAppDataMgr.GetValue("xFMCFltPlanPath", "")
        lblxFMCFltPlanPath.Text = gxFMCFltPlanPath

        gTextLineFltPlanPath = gAppDataMgr.GetValue("TextLineFltPlanPath", "")
        lblTextLineFltPlanPath.Text = gTextLineFltPlanPath

        gTFDiFltPlanPath = gAppDataMgr.GetValue("TFDiFltPlanPath", "")
        lblTFDiFltPlanPath.Text = gTFDiFltPlanPath

        gPMDGFltPlanPath = gAppDataMgr.GetValue("PMDGFltPlanPath", "")
        lblPMDGFltPlanPath.Text = gPMDGFltPlanPath

        gFFA320FltPlanPath = gAppDataMgr.GetValue("FFA320FltPlanPath", "")
        lblFFA320FltPlanPath.Text = gFFA320FltPlanPath

        gFFA320NAVFltPlanPath = gAppDataMgr.GetValue("FFA320NAVFltPlanPath", "")
        lblFFA320NAVFltPlanPath.Text = gFFA320NAVFltPlanPath

        gFS9FltPlanPath = gAppDataMgr.GetValue("FS9FltPlanPath", "")
        lblFS9FltPlanPath.Text = gFS9FltPlanPath

        gFlt1FltPlanPath = gAppDataMgr.GetValue("Flt1FltPlanPath", "")
        lblFlt1FltPlanPath.Text = gFlt1FltPlanPath

        ' Read under iFlyFltPlanPath, the key the iFly folder button saves, and shown in
        ' lbliFlyRoutePath.
        giFlyFltPlanPath = gAppDataMgr.GetValue("iFlyFltPlanPath", "")
        lbliFlyRoutePath.Text = giFlyFltPlanPath

        ' Export flags default to off. Assigning Checked here raises the matching CheckedChanged
        ' handler whenever the stored value differs from the check box's initial state, and that
        ' handler writes the same value back, so the round trip leaves the store unchanged.
        chkFSXExport.Checked = gAppDataMgr.GetBooleanValue("FSXExport", False)
        chkP3DExport.Checked = gAppDataMgr.GetBooleanValue("P3DExport", False)
        chkMSFSExport.Checked = gAppDataMgr.GetBooleanValue("MSFSExport", False)
        chkXP10Export.Checked = gAppDataMgr.GetBooleanValue("XP10Export", False)
        chkXP11Export.Checked = gAppDataMgr.GetBooleanValue("XP11Export", False)
        chkAerosoftExport.Checked = gAppDataMgr.GetBooleanValue("AerosoftExport", False)
        chkFltFactorExport.Checked = gAppDataMgr.GetBooleanValue("FltFactorExport", False)
        chkGTNExport.Checked = gAppDataMgr.GetBooleanValue("GTNExport", False)
        ' Read and shown the same way as the export flags, with the same off default.
        chkGTNExcludeLatLon.Checked = gAppDataMgr.GetBooleanValue("GTNExcludeLatLon", False)
        chkUFMCExport.Checked = gAppDataMgr.GetBooleanValue("UFMCExport", False)
        chkxFMCExport.Checked = gAppDataMgr.GetBooleanValue("xFMCExport", False)
        chkTextLineExport.Checked = gAppDataMgr.GetBooleanValue("TextLineExport", False)
        chkTFDiExport.Checked = gAppDataMgr.GetBooleanValue("TFDiExport", False)
        chkPMDGExport.Checked = gAppDataMgr.GetBooleanValue("PMDGExport", False)
        chkFFA320Export.Checked = gAppDataMgr.GetBooleanValue("FFA320Export", False)
        chkFFA320NavExport.Checked = gAppDataMgr.GetBooleanValue("FFA320NavExport", False)
        chkFS9Export.Checked = gAppDataMgr.GetBooleanValue("FS9Export", False)
        chkFlt1Export.Checked = gAppDataMgr.GetBooleanValue("Flt1Export", False)
        chkiFlyRoute.Checked = gAppDataMgr.GetBooleanValue("iFlyRoute", False)

        ' Both options default to on, unlike the export flags. Each global is set before its check
        ' box, so if the assignment fires the handler, the handler copies back the value the
        ' global already holds.
        gOverwriteExistingExportFiles = gAppDataMgr.GetBooleanValue("OverwriteExistingExportFiles", True)
        chkOverwriteExistingFiles.Checked = gOverwriteExistingExportFiles
        gExportSIDSTARAppr = gAppDataMgr.GetBooleanValue("ExportSIDSTARAppr", True)
        chkExportSIDSTARAppr.Checked = gExportSIDSTARAppr

    End Sub

    ''' <summary>
    ''' Each export-flag handler only persists its flag through gAppDataMgr under the key
    ''' frmFPExport_Load reads; unlike the overwrite and SIDSTAR handlers it sets no global, so the
    ''' check box and the store are the only copies of these flags in this file.
    ''' </summary>
    Private Sub chkFSXExport_CheckedChanged(sender As Object, e As EventArgs) Handles chkFSXExport.CheckedChanged

        gAppDataMgr.SetBooleanValue("FSXExport", chkFSXExport.Checked, True)

    End Sub

    Private Sub chkP3DExport_CheckedChanged(sender As Object, e As EventArgs) Handles chkP3DExport.CheckedChanged

        gAppDataMgr.SetBooleanValue("P3DExport", chkP3DExport.Checked, True)

    End Sub

    Private Sub chkMSFSExport_CheckedChanged(sender As Object, e As EventArgs) Handles chkMSFSExport.CheckedChanged

        gAppDataMgr.SetBooleanValue("MSFSExport", chkMSFSExport.Checked, True)

    End Sub

    Private Sub chkXP10Export_CheckedChanged(sender As Object, e As EventArgs) Handles chkXP10Export.CheckedChanged

        gAppDataMgr.SetBooleanValue("XP10Export", chkXP10Export.Checked, True)

    End Sub

    Private Sub chkXP11Export_CheckedChanged(sender As Object, e As EventArgs) Handles chkXP11Export.CheckedChanged

        gAppDataMgr.SetBooleanValue("XP11Export", chkXP11Export.Checked, True)

    End Sub

    Private Sub chkAerosoftExport_CheckedChanged(sender As Object, e As EventArgs) Handles chkAerosoftExport.CheckedChanged

        gAppDataMgr.SetBooleanValue("AerosoftExport", chkAerosoftExport.Checked, True)

    End Sub

    Private Sub chkFltFactorExport_CheckedChanged(sender As Object, e As EventArgs) Handles chkFltFactorExport.CheckedChanged

        gAppDataMgr.SetBooleanValue("FltFactorExport", chkFltFactorExport.Checked, True)

    End Sub

    Private Sub chkGTNExport_CheckedChanged(sender As Object, e As EventArgs) Handles chkGTNExport.CheckedChanged

        ' Saves only the export flag; the GTN folder is saved by btnGTNFltPlanPath_Click under its
        ' own key.
        gAppDataMgr.SetBooleanValue("GTNExport", chkGTNExport.Checked, True)

    End Sub

    Private Sub chkGTNExcludeLatLon_CheckedChanged(sender As Object, e As EventArgs) Handles chkGTNExcludeLatLon.CheckedChanged

        ' Saved by the same pattern as the export flags, under a key shared only with its line in
        ' frmFPExport_Load.
        gAppDataMgr.SetBooleanValue("GTNExcludeLatLon", chkGTNExcludeLatLon.Checked, True)

    End Sub

    Private Sub chkUFMCExport_CheckedChanged(sender As Object, e As EventArgs) Handles chkUFMCExport.CheckedChanged

        gAppDataMgr.SetBooleanValue("UFMCExport", chkUFMCExport.Checked, True)

    End Sub

    Private Sub chkxFMCExport_CheckedChanged(sender As Object, e As EventArgs) Handles chkxFMCExport.CheckedChanged

        gAppDataMgr.SetBooleanValue("xFMCExport", chkxFMCExport.Checked, True)

    End Sub

    Private Sub chkTextLineExport_CheckedChanged(sender As Object, e As EventArgs) Handles chkTextLineExport.CheckedChanged

        gAppDataMgr.SetBooleanValue("TextLineExport", chkTextLineExport.Checked, True)

    End Sub

    Private Sub chkTFDiExport_CheckedChanged(sender As Object, e As EventArgs) Handles chkTFDiExport.CheckedChanged

        gAppDataMgr.SetBooleanValue("TFDiExport", chkTFDiExport.Checked, True)

    End Sub

    Private Sub chkPMDGExport_CheckedChanged(sender As Object, e As EventArgs) Handles chkPMDGExport.CheckedChanged

        gAppDataMgr.SetBooleanValue("PMDGExport", chkPMDGExport.Checked, True)

    End Sub

    Private Sub chkFFA320Export_CheckedChanged(sender As Object, e As EventArgs) Handles chkFFA320Export.CheckedChanged

        gAppDataMgr.SetBooleanValue("FFA320Export", chkFFA320Export.Checked, True)

    End Sub

    Private Sub chkFFA320NavExport_CheckedChanged(sender As Object, e As EventArgs) Handles chkFFA320NavExport.CheckedChanged

        ' The key here is FFA320NavExport, with lower-case av, while the folder key is
        ' FFA320NAVFltPlanPath; each spelling must stay as frmFPExport_Load reads it.
        gAppDataMgr.SetBooleanValue("FFA320NavExport", chkFFA320NavExport.Checked, True)

    End Sub

    Private Sub chkFS9Export_CheckedChanged(sender As Object, e As EventArgs) Handles chkFS9Export.CheckedChanged

        gAppDataMgr.SetBooleanValue("FS9Export", chkFS9Export.Checked, True)

    End Sub

    Private Sub chkFlt1Export_CheckedChanged(sender As Object, e As EventArgs) Handles chkFlt1Export.CheckedChanged

        gAppDataMgr.SetBooleanValue("Flt1Export", chkFlt1Export.Checked, True)

    End Sub

    Private Sub chkiFlyRoute_CheckedChanged(sender As Object, e As EventArgs) Handles chkiFlyRoute.CheckedChanged

        ' Saved under iFlyRoute, a different entry from the iFlyFltPlanPath folder key.
        gAppDataMgr.SetBooleanValue("iFlyRoute", chkiFlyRoute.Checked, True)

    End Sub

    ''' <summary>
    ''' Updates the global before persisting, so code reading gExportSIDSTARAppr sees the new value
    ''' at once, also when this runs from the assignment in frmFPExport_Load.
    ''' </summary>
    Private Sub chkExportSIDSTARAppr_CheckedChanged(sender As Object, e As EventArgs) Handles chkExportSIDSTARAppr.CheckedChanged
        Dim blnExportSIDSTARAppr As Boolean = chkExportSIDSTARAppr.Checked

        gExportSIDSTARAppr = blnExportSIDSTARAppr
        gAppDataMgr.SetBooleanValue("ExportSIDSTARAppr", gExportSIDSTARAppr, True)

    End Sub

    ''' <summary>
    ''' Same order as the SIDSTAR handler: the global first, then the store, so
    ''' gOverwriteExistingExportFiles and the stored value always match after this runs.
    ''' </summary>
    Private Sub chkOverwriteExistingFiles_CheckedChanged(sender As Object, e As EventArgs) Handles chkOverwriteExistingFiles.CheckedChanged
        Dim blnOverwriteExistingFiles As Boolean = chkOverwriteExistingFiles.Checked

        gOverwriteExistingExportFiles = blnOverwriteExistingFiles

        gAppDataMgr.SetBooleanValue("OverwriteExistingExportFiles", gOverwriteExistingExportFiles, True)

    End Sub

End Class
