Imports System.IO

''' <summary>
''' DoImportFromFile and DoExportTaxiways (the Save-Load tab, declared in frmTaxiwayGateMnt.SaveLoadTab.vb)
''' read and write the airport's gates and taxi paths through the form's backup files
''' (frmTaxiwayGateMnt.TaxiwayGateFiles.vb): they were written calling ImportGatesFromFile, ImportTaxiwaysFromFile,
''' CheckForXMLAndZZZ, ExportXPlaneAptDat, RefreshGates, RefreshTaxiways and RefreshAirportView,
''' names of RestoreTaxiwayGates, RestoreTaxiwayPaths, SaveTaxiwayGates, SaveTaxiwayPaths,
''' RefreshCurAirport and RefreshMap.
'''
''' CountFailingPoints is called after a gate's airlines change (chklbGateAirlines_SelectedIndexChanged)
''' and is declared nowhere; no caller reads a result and no control shows a count, so what it
''' counts can't be told from the code. It is a partial method without a body: the call does nothing.
''' </summary>
Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    Partial Private Sub CountFailingPoints()
    End Sub

    ''' <summary>Routine to import the gates or taxiways of the selected airport from a file and save them.</summary>
    ''' <param name="importPath">As String: full path of the file to import</param>
    ''' <remarks>Calls: RestoreTaxiwayGates, RestoreTaxiwayPaths.</remarks>
    Private Sub DoImportFromFile(importPath As String)

        Select Case importMode

            Case IMPORT_GATES
                If String.IsNullOrEmpty(Me.selectedAirportFolder) Then
                    MsgBox(My.Resources.msgNoSelectedAirport, MsgBoxTopMost)
                    Exit Sub
                End If
                If String.IsNullOrEmpty(importPath) OrElse Not File.Exists(importPath) Then
                    MsgBox(My.Resources.msgImportFileNotFound, MsgBoxTopMost)
                    Exit Sub
                End If
                If RestoreTaxiwayGates(selectedAirportFolder, importPath) Then
                    ' Changes are committed only after the import reports success. The grids and
                    ' map are refreshed after the save, so they show the saved data.
                    Dim count As Integer = mBaseDb.SaveChanges()
                    Dim msg As MsgBoxResult = MsgBox(My.Resources.msgGatesImportCompleteFrom & selectedAirportFolder, MsgBoxTopMost)
                    RefreshCurAirport()
                    RefreshMap()
                Else
                    Dim msg As MsgBoxResult = MsgBox(My.Resources.msgGatesImportCanceledNoChanges & selectedAirportFolder, MsgBoxTopMost)
                End If

            Case IMPORT_TAXIWAYS
                If String.IsNullOrEmpty(Me.selectedAirportFolder) Then
                    Dim msg As MsgBoxResult = MsgBox(My.Resources.msgNoSelectedAirport, MsgBoxTopMost)
                    Exit Sub
                End If
                If String.IsNullOrEmpty(importPath) OrElse Not File.Exists(importPath) Then
                    MsgBox(My.Resources.msgImportFileNotFound, MsgBoxTopMost)
                    Exit Sub
                End If
                If RestoreTaxiwayPaths(selectedAirportFolder, importPath) Then
                    Dim count As Integer = mBaseDb.SaveChanges()
                    Dim msg As MsgBoxResult = MsgBox(My.Resources.msgTaxiwaysImportCompleteFrom & selectedAirportFolder, MsgBoxTopMost)
                    RefreshCurAirport()
                    RefreshMap()
                Else
                    Dim msg As MsgBoxResult = MsgBox(My.Resources.msgTaxiwaysImportCanceledNoChanges & selectedAirportFolder, MsgBoxTopMost)
                End If
        End Select
        Me.importMode = Nothing
        Me.selectedAirportFolder = Nothing
    End Sub

    ''' <summary>Routine to export the gates or taxiways of the selected airport.</summary>
    ''' <param name="exportPath">As String: full path of the export file</param>
    ''' <remarks>Calls: SaveTaxiwayGates, SaveTaxiwayPaths.</remarks>
    Private Sub DoExportTaxiways(exportPath As String)
        ' Any importMode other than gates or taxiways does nothing, but the state is still
        ' cleared. The early Exit Sub paths leave the state set.
        Select Case importMode
            Case IMPORT_GATES
                If String.IsNullOrEmpty(selectedAirportFolder) Then
                    Dim msg1 As MsgBoxResult = MsgBox(My.Resources.msgNoSelectedFolder, MsgBoxTopMost)
                    Exit Sub
                End If
                ' Only the folder of exportPath has to exist. The file itself is created or
                ' replaced by the export.
                If String.IsNullOrEmpty(exportPath) OrElse Not Directory.Exists(Path.GetDirectoryName(exportPath)) Then
                    Dim msg1 As MsgBoxResult = MsgBox(My.Resources.msgMSFSExportPathCantBeDeterminedCheckIniFile, MsgBoxTopMost)
                    Exit Sub
                End If
                If SaveTaxiwayGates(selectedAirportFolder, exportPath) Then
                    Dim msg2 As MsgBoxResult = MsgBox(My.Resources.msgExportCompleteTo & selectedAirportFolder, MsgBoxTopMost)
                Else
                    Dim msg2 As MsgBoxResult = MsgBox(My.Resources.msgExportCanceledNoChanges & selectedAirportFolder, MsgBoxTopMost)
                End If

            Case IMPORT_TAXIWAYS
                If String.IsNullOrEmpty(selectedAirportFolder) Then
                    Dim msg As MsgBoxResult = MsgBox(My.Resources.msgNoSelectedFolder, MsgBoxTopMost)
                    Exit Sub
                End If
                If String.IsNullOrEmpty(exportPath) OrElse Not Directory.Exists(Path.GetDirectoryName(exportPath)) Then
                    Dim msg As MsgBoxResult = MsgBox(My.Resources.msgMSFSExportPathCantBeDeterminedCheckIniFile, MsgBoxTopMost)
                    Exit Sub
                End If
                If SaveTaxiwayPaths(selectedAirportFolder, exportPath) Then
                    Dim msg As MsgBoxResult = MsgBox(My.Resources.msgTaxiwaysExportCompleteTo & selectedAirportFolder, MsgBoxTopMost)
                Else
                    Dim msg As MsgBoxResult = MsgBox(My.Resources.msgTaxiwaysExportCanceledNoChanges & selectedAirportFolder, MsgBoxTopMost)
                End If

        End Select
        Me.importMode = Nothing
        Me.selectedAirportFolder = Nothing
    End Sub

End Class
