' Lets the user pick a folder for each simulator through one shared folder dialog. Each handler
' runs the same steps. It shows the dialog, and on OK it copies the chosen path into that
' simulator's label, then its global variable, then the app data store under a key of its own.
' Cancelling leaves all three unchanged.
Partial Public Class frmFPExport
    Inherits System.Windows.Forms.Form

#Region "FSX+Variants Control Handlers"
    ''' <summary>
    ''' The global is read back from the label after the label is set, so the two always hold the
    ''' same string.
    ''' </summary>
    Private Sub btnFSXFltPlnPath_Click(sender As Object, e As System.EventArgs) Handles btnFSXFltPlnPath.Click
        ' dlgFolders is shared by every handler here. Setting the button flag on each click keeps
        ' the result independent of which handler ran before.
        dlgFolders.ShowNewFolderButton = True
        ' Any result other than OK skips the update, so the old path stays in place.
        If dlgFolders.ShowDialog() = DialogResult.OK Then
            Me.lblFSXFltPlanPath.Text = dlgFolders.SelectedPath
            gFSXFltPlanPath = lblFSXFltPlanPath.Text
            ' The key "FSXFltPlanPath" is what separates this simulator's stored path from the
            ' others.
            gAppDataMgr.SetValue("FSXFltPlanPath", gFSXFltPlanPath, True)
        End If
    End Sub

    ''' <summary>
    ''' Same steps as the FSX handler, using the P3D label, global and key.
    ''' </summary>
    Private Sub btnP3DFltPlnPath_Click(sender As Object, e As System.EventArgs) Handles btnP3DFltPlnPath.Click
        dlgFolders.ShowNewFolderButton = True
        If dlgFolders.ShowDialog() = DialogResult.OK Then
            Me.lblP3DFltPlanPath.Text = dlgFolders.SelectedPath
            gP3DFltPlanPath = Me.lblP3DFltPlanPath.Text
            gAppDataMgr.SetValue("P3DFltPlanPath", gP3DFltPlanPath, True)
        End If
    End Sub
#End Region

#Region "MSFS Control Handlers"
    ''' <summary>
    ''' Same steps, using the MSFS label, global and key.
    ''' </summary>
    Private Sub btnMSFSFltPlnPath_Click(sender As Object, e As System.EventArgs) Handles btnMSFSFltPlnPath.Click
        dlgFolders.ShowNewFolderButton = True
        If dlgFolders.ShowDialog() = DialogResult.OK Then
            Me.lblMSFSFltPlanPath.Text = dlgFolders.SelectedPath
            gMSFSFltPlanPath = Me.lblMSFSFltPlanPath.Text
            gAppDataMgr.SetValue("MSFSFltPlanPath", gMSFSFltPlanPath, True)
        End If
    End Sub
#End Region

#Region "XPlane10 Control Handlers"
    ''' <summary>
    ''' Same steps, using the XPlane10 label, global and key.
    ''' </summary>
    Private Sub btnXPlane10FltPlnPath_Click(sender As Object, e As System.EventArgs) Handles btnXPlane10FltPlnPath.Click
        dlgFolders.ShowNewFolderButton = True
        If dlgFolders.ShowDialog() = DialogResult.OK Then
            Me.lblXPlane10FltPlanPath.Text = dlgFolders.SelectedPath
            gXPlane10FltPlanPath = Me.lblXPlane10FltPlanPath.Text
            gAppDataMgr.SetValue("XPlane10FltPlanPath", gXPlane10FltPlanPath, True)
        End If
    End Sub
#End Region

#Region "XPlane11 Control Handlers"
    ''' <summary>
    ''' Same steps, using the XPlane11 label, global and key.
    ''' </summary>
    Private Sub btnXPlane11FltPlnPath_Click(sender As Object, e As System.EventArgs) Handles btnXPlane11FltPlnPath.Click
        dlgFolders.ShowNewFolderButton = True
        If dlgFolders.ShowDialog() = DialogResult.OK Then
            Me.lblXPlane11FltPlanPath.Text = dlgFolders.SelectedPath
            gXPlane11FltPlanPath = Me.lblXPlane11FltPlanPath.Text
            gAppDataMgr.SetValue("XPlane11FltPlanPath", gXPlane11FltPlanPath, True)
        End If
    End Sub
#End Region

#Region "Aerosoft Control Handlers"
    ''' <summary>
    ''' Same steps, using the Aerosoft label, global and key.
    ''' </summary>
    Private Sub btnAerosoftFltPlanPath_Click(sender As Object, e As System.EventArgs) Handles btnAerosoftFltPlanPath.Click
        dlgFolders.ShowNewFolderButton = True
        If dlgFolders.ShowDialog() = DialogResult.OK Then
            Me.lblAerosoftFltPlanPath.Text = dlgFolders.SelectedPath
            gAerosoftFltPlanPath = Me.lblAerosoftFltPlanPath.Text
            gAppDataMgr.SetValue("AerosoftFltPlanPath", gAerosoftFltPlanPath, True)
        End If
    End Sub
#End Region

End Class
