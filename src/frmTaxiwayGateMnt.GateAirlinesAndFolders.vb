' Keeps a checked list of airlines in step with whichever gate bsGates points at, and handles
' favorites, simulator root folders and the choice of import source. When the gates position
' changes, the previous gate's airline codes are stored back, the checklist is rebuilt from the
' new gate's AssignedAirlines, and a gate being moved on the map may be handed over to the new
' current gate. Checking or unchecking an airline edits the current gate directly, then refreshes
' the gate-airline binding and recounts failing points. Folder and radio button handlers write
' each choice both to module globals and to gAppDataMgr.
Imports System.Data.Entity
Imports System.Data.Entity.Validation
Imports System.Data.SqlClient
Imports System.Linq
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Reflection
Imports Equin.ApplicationFramework
Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gate whose map marker is being repositioned; when set and FirstTimeThru is true, a change of
    ''' current gate updates its map position and links the marker to the newly current gate.
    ''' </summary>
    Dim GateBeingMoved As Gate
    ''' <summary>
    ''' Gate whose airlines the checklist currently shows, remembered so its codes can be stored
    ''' back before the checklist is overwritten for another gate.
    ''' </summary>
    Dim bsGateAirlinesCurrentGate As Gate
    ''' <summary>
    ''' Caption of the import source chosen by the radio button click handlers.
    ''' </summary>
    Private rbImportFromSelectedText As String
    ''' <summary>
    ''' Only when this is true does a position change touch the gate being moved on the map; none of
    ''' these handlers sets it.
    ''' </summary>
    Private FirstTimeThru As Boolean

    Private Sub bsGates_PositionChanged(sender As Object, e As EventArgs) Handles bsGates.PositionChanged
        Dim CurrentGate As Gate

        ' Mono raises PositionChanged at position -1 while a new list is set, where Current throws.
        If bsGates.Position > -1 AndAlso bsGates.Current IsNot Nothing Then
            ' Store codes only when the selection really moves to a different gate, so the event
            ' firing again on the same gate does not write anything back.
            If bsGateAirlinesCurrentGate IsNot Nothing Then
                If Not bsGateAirlinesCurrentGate.Equals(bsGates.Current) Then
                    'So if bsGateAirlinesCurrentGate <> bsgates.current then, we need to store the airline codes
                    'back to the gate
                    bsGateAirlinesCurrentGate.StoreAirlineCodes()

                End If
            End If
            ' Recorded before the checklist is rebuilt, so the next position change knows which
            ' gate to save.
            bsGateAirlinesCurrentGate = CType(bsGates.Current, Gate)

            'Now change the gate airlines
            CurrentGate = CType(bsGateAirlinesCurrentGate, Gate)

            'First uncheck all the airlines (from a copy: unchecking changes CheckedIndices)
            For Each i In chklbGateAirlines.CheckedIndices.Cast(Of Integer).ToList
                chklbGateAirlines.SetItemChecked(i, False)

            Next

            'Check those associated with the current gate...if not display 
            'airlines only is checked the gate will always have airline codes
            For Each tmpAirline In CurrentGate.AssignedAirlines

                ' IndexOf matches with Equals against the checklist items; an assigned airline not
                ' present in the checklist gives -1 and is skipped.
                Dim myindex As Integer = chklbGateAirlines.Items.IndexOf(tmpAirline)
                If myindex > -1 Then
                    chklbGateAirlines.SetItemChecked(myindex, True)


                End If
            Next


            If FirstTimeThru Then
                'Set current value of gate position to the gate being moved, unless this 
                'is the current value...is.

                If GateBeingMoved IsNot Nothing Then


                    ' If the moved gate is already the current one, nothing happens; otherwise the
                    ' old gate's marker position is written back, and the marker is linked to the
                    ' new current gate (the returned marker is not used here).
                    If GateBeingMoved.Equals(bsGateAirlinesCurrentGate) Then
                    Else
                        GMapUpdateGate(GateBeingMoved)

                        'Now set current value of the gate being moved to the 
                        'current gate
                        Dim newMarker = LinkGateData(bsGateAirlinesCurrentGate)
                    End If
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Decides between adding and removing by whether the selected item is among the checked
    ''' indices, then refreshes the dependent list and validation count.
    ''' </summary>
    Private Sub chklbGateAirlines_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chklbGateAirlines.SelectedIndexChanged
        Dim SelectedAirline As Object

        If bsGates.Current IsNot Nothing Then
            ' Reads the item at SelectedIndex, so this relies on the event coming from an actual
            ' selection.
            SelectedAirline = chklbGateAirlines.Items(chklbGateAirlines.SelectedIndex)
            If chklbGateAirlines.CheckedIndices.Contains(chklbGateAirlines.SelectedIndex) Then
                'Add airline to current gate
                If SelectedAirline Is Nothing Then
                Else
                    CType(bsGates.Current, Gate).AddAirline(CType(SelectedAirline, Airline))
                End If

            Else
                'Remove airline from sender
                If SelectedAirline Is Nothing Then
                Else
                    ' Removal goes by ICAO code, while adding passes the whole Airline object.
                    CType(bsGates.Current, Gate).RemoveAirlineCode(CType(SelectedAirline, Airline).ICAO_Code)
                End If
            End If
            ' Refresh the gate-airlines list and apply its sort again, Display_Order then
            ' ICAO_Code, so the change shows in order; CountFailingPoints then updates the failing
            ' tally.
            bsGateAirlines.ResetBindings(False)
            bsGateAirlines.Sort = "Display_Order, ICAO_Code"
            CountFailingPoints()

        End If

    End Sub

    ''' <summary>
    ''' Takes the import source from the caption of whichever radio button raised the click.
    ''' </summary>
    Private Sub rbImportFromP3D_Click(sender As Object, e As EventArgs)
        rbImportFromSelectedText = CType(sender, RadioButton).Text

    End Sub

    ''' <summary>
    ''' Sets a fixed caption whatever control raised the event.
    ''' </summary>
    Private Sub rbImportFromP3D_Click_1(sender As Object, e As EventArgs)
        rbImportFromSelectedText = "Microsoft Flight Simulator X - Terrain data import free"

    End Sub

    ''' <summary>
    ''' Enumerating bsAirlines yields the rows of its current view as ObjectView wrappers, so only
    ''' those rows are marked; ResetBindings(False) redraws values without rebuilding the columns.
    ''' </summary>
    Private Sub btnAddSelectedToFavorites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSelectedToFavorites.Click
        'Add the selected records to the favorites list
        'Set favorite property to true for each row of the displayed airlines
        'SImply get the value of the Selected Field

        For Each sobjectView As ObjectView(Of Airline) In bsAirlines
            sobjectView.Object.Favorite = True
        Next

        'Reset the selected listing
        bsAirlines.ResetBindings(False)

    End Sub

    ''' <summary>
    ''' Counterpart of the favorites handler: clears Favorite only on rows in the current view,
    ''' leaving rows outside it unchanged.
    ''' </summary>
    Private Sub btnClearFavorites_Click(sender As Object, e As EventArgs) Handles btnClearFavorites.Click
        'Remove the displayed records from the favorites list

        'Set favorite property to false for each row of the displayed airlines

        For Each sobjectView As ObjectView(Of Airline) In bsAirlines
            sobjectView.Object.Favorite = False
        Next

        'Reset the selected listing
        bsAirlines.ResetBindings(False)
    End Sub

    Private Sub btnXPlaneRootWxFolder_Click(sender As Object, e As EventArgs) Handles btnXPlaneRootWxFolder.Click
        ' On OK, the path goes into the text box, the module global and the persisted settings; a
        ' cancelled dialog changes nothing.
        If dlgFolders.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Set after the dialog has closed, so it affects only the next time the dialog is
            ' shown.
            dlgFolders.ShowNewFolderButton = True
            txtXPlaneRootFolder.Text = dlgFolders.SelectedPath
            modP2ADataGlobal.gXPlaneRootFolder = txtXPlaneRootFolder.Text
            modP2ADataGlobal.gAppDataMgr.SetValue(IAppDataMgr.KeyValues.gXPlaneRootFolder, modP2ADataGlobal.gXPlaneRootFolder, True)

        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the P3D root folder.
    ''' </summary>
    Private Sub btnP3DRootFolder_Click(sender As Object, e As EventArgs) Handles btnP3DRootFolder.Click
        If dlgFolders.ShowDialog() = Windows.Forms.DialogResult.OK Then
            dlgFolders.ShowNewFolderButton = True
            txtP3DRootFolder.Text = dlgFolders.SelectedPath
            modP2ADataGlobal.gP3DRootFolder = txtP3DRootFolder.Text
            modP2ADataGlobal.gAppDataMgr.SetValue(IAppDataMgr.KeyValues.gP3DRootFolder, modP2ADataGlobal.gP3DRootFolder, True)

        End If
    End Sub

    ''' <summary>
    ''' The MSFS path is shown in the import-folder text box but stored as the MSFS root folder.
    ''' </summary>
    Private Sub btnMSFSRootFolder_Click(sender As Object, e As EventArgs) Handles btnMSFSRootFolder.Click
        If dlgFolders.ShowDialog() = Windows.Forms.DialogResult.OK Then
            dlgFolders.ShowNewFolderButton = True
            txtMSFSImportFolder.Text = dlgFolders.SelectedPath
            modP2ADataGlobal.gMSFSRootFolder = txtMSFSImportFolder.Text
            modP2ADataGlobal.gAppDataMgr.SetValue(IAppDataMgr.KeyValues.gMSFSRootFolder, modP2ADataGlobal.gMSFSRootFolder, True)

        End If
    End Sub
    ''' <summary>
    ''' Same pattern for the FSX root folder.
    ''' </summary>
    Private Sub btnFSXRootWxFolder_Click(sender As Object, e As EventArgs) Handles btnFSXRootWxFolder.Click
        If dlgFolders.ShowDialog() = Windows.Forms.DialogResult.OK Then
            dlgFolders.ShowNewFolderButton = True
            txtFSXRootFolder.Text = dlgFolders.SelectedPath
            modP2ADataGlobal.gFSXRootFolder = txtFSXRootFolder.Text
            modP2ADataGlobal.gAppDataMgr.SetValue(IAppDataMgr.KeyValues.gFSXRootFolder, modP2ADataGlobal.gFSXRootFolder, True)

        End If
    End Sub

    ''' <summary>
    ''' When this button becomes checked, its simulator constant is recorded, persisted as
    ''' Sim_To_Import_From, and the all-airport import buttons are shown; the unchecked event from
    ''' the button losing selection falls through.
    ''' </summary>
    Private Sub rdoImportFromP3D_CheckedChanged(sender As Object, e As EventArgs) Handles rbImportFromP3D.CheckedChanged
        If rbImportFromP3D.Checked Then
            m_simulatorImportFolder = SIM_P3D

            modP2ADataGlobal.gAppDataMgr.SetValue(IAppDataMgr.KeyValues.Sim_To_Import_From, m_simulatorImportFolder, True)
            btnImportGatesAllAirports.Visible = True
            btnImportTaxiwaysFromAllAirports.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Same as the P3D handler, with the MSFS constant.
    ''' </summary>
    Private Sub rdoImportFromMSFS_CheckedChanged(sender As Object, e As EventArgs) Handles rbImportFromMSFS.CheckedChanged
        If rbImportFromMSFS.Checked Then

            m_simulatorImportFolder = SIM_MSFS

            modP2ADataGlobal.gAppDataMgr.SetValue(IAppDataMgr.KeyValues.Sim_To_Import_From, m_simulatorImportFolder, True)
            btnImportGatesAllAirports.Visible = True
            btnImportTaxiwaysFromAllAirports.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Same as the P3D handler, with the FSX constant.
    ''' </summary>
    Private Sub rdoImportFromFSX_CheckedChanged(sender As Object, e As EventArgs) Handles rbImportFromFSX.CheckedChanged
        If rbImportFromFSX.Checked Then

            m_simulatorImportFolder = SIM_FSX

            modP2ADataGlobal.gAppDataMgr.SetValue(IAppDataMgr.KeyValues.Sim_To_Import_From, m_simulatorImportFolder, True)
            btnImportGatesAllAirports.Visible = True
            btnImportTaxiwaysFromAllAirports.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Same as the P3D handler, with the X-Plane constant.
    ''' </summary>
    Private Sub rdoImportFromXPlane_CheckedChanged(sender As Object, e As EventArgs) Handles rbImportFromXPlane.CheckedChanged
        If rbImportFromXPlane.Checked Then

            m_simulatorImportFolder = SIM_XPLANE
            modP2ADataGlobal.gAppDataMgr.SetValue(IAppDataMgr.KeyValues.Sim_To_Import_From, m_simulatorImportFolder, True)
            btnImportGatesAllAirports.Visible = True
            btnImportTaxiwaysFromAllAirports.Visible = True
        End If
    End Sub

End Class
