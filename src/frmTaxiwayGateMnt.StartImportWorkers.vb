Imports System.IO
Imports System.Data.Entity

Imports Equin.ApplicationFramework
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET
Imports GMap.NET.WindowsForms.ToolTips


Partial Public Class frmTaxiwayGateMnt
    Inherits Form

    ''' <summary>
    ''' MsgBoxStyle has no top-most member, so this flag is cast in and combined with Or alongside
    ''' the enum's own flags.
    ''' </summary>
    Private Const MsgBoxTopMost As MsgBoxStyle = CType(&H40000, MsgBoxStyle)

    ''' <summary>Asks whether the user wants to install the xpDBEditor for X-Plane users</summary>
    ''' <returns>DialogResult.OK if the installer was started, Cancel if the user declined, Abort if the installer file cannot be found</returns>
    Private Function IsInstallerNeeded() As DialogResult
        Dim installerPath As String
        ' GetDirectoryName returns no trailing separator, so the resource string must begin with
        ' one.
        installerPath = Path.GetDirectoryName(Application.ExecutablePath) & My.Resources.strXPDBEditorInstaller
        ' The installer is copied only when the target is absent. Overwrite is True in case the
        ' file appears between the check and the copy.
        If Not File.Exists(gAppPath & My.Resources.strXPDBEditorExe) Then
            Try
                File.Copy(installerPath, gAppPath & My.Resources.strXPDBEditorExe, True)
            Catch ex As Exception
                ' A failed copy is tolerated when the target exists anyway. Only a missing target
                ' aborts.
                If Not File.Exists(gAppPath & My.Resources.strXPDBEditorExe) Then
                    Dim msg As MsgBoxResult = MsgBox(My.Resources.msgInstallX_PlaneDBError, MsgBoxTopMost Or MsgBoxStyle.MsgBoxSetForeground, My.Resources.ttlX_PlaneDBError)
                    Return DialogResult.Abort
                Else
                    Exit Try
                End If
            End Try
        End If
        If MsgBox(My.Resources.msgInstallX_Plane4DBEditor, MsgBoxTopMost Or MsgBoxStyle.YesNo, My.Resources.ttlX_PlaneDBPrompt) = MsgBoxResult.Yes Then
            Dim si As New ProcessStartInfo
            si.FileName = gAppPath & My.Resources.strXPDBEditorExe
            si.WorkingDirectory = gAppPath
            Dim pInstaller As New Process
            ' Without this, Exited is never raised and the import after installation never starts.
            pInstaller.EnableRaisingEvents = True
            pInstaller.StartInfo = si
            ' SynchronizingObject is the form, so Exited is marshalled and InstallerExited runs on
            ' the UI thread.
            pInstaller.SynchronizingObject = Me
            AddHandler pInstaller.Exited, AddressOf InstallerExited
            ' Start returns as soon as the installer launches, so OK means "started", not
            ' "installed". The import continues in InstallerExited.
            Dim result As Boolean = pInstaller.Start()
            Return DialogResult.OK
        Else : Return DialogResult.Cancel
        End If
    End Function


    ''' <summary>Returns the root folder of the current simulator, or Nothing if its files cannot be found.</summary>
    ''' <remarks></remarks>
    Private Function GetP3DAppPath() As String

        Dim appPath As String

        Select Case m_simulatorImportFolder
            Case SIM_P3D

                appPath = txtP3DRootFolder.Text
                ' All three files must exist under the folder. The text box value is concatenated
                ' directly, so its trailing separator matters.
                If Not File.Exists(appPath & My.Resources.strP3DEffectsFile) _
                    OrElse Not File.Exists(appPath & My.Resources.strP3DMaterialsDefFile) _
                    OrElse Not File.Exists(appPath & My.Resources.strP3DSceneryConfigFile) Then
                    MsgBox(My.Resources.msgP3DFilesError, MsgBoxTopMost Or MsgBoxStyle.MsgBoxSetForeground, My.Resources.ttlSimFilesError)
                    Return Nothing
                End If

            Case SIM_MSFS

                appPath = txtMSFSImportFolder.Text
                If Not File.Exists(appPath & My.Resources.strP3DEffectsFile) _
                    OrElse Not File.Exists(appPath & My.Resources.strP3DMaterialsDefFile) _
                    OrElse Not File.Exists(appPath & My.Resources.strP3DSceneryConfigFile) Then
                    Dim msg As MsgBoxResult = MsgBox(My.Resources.msgP3DFilesError, MsgBoxTopMost Or MsgBoxStyle.MsgBoxSetForeground, My.Resources.ttlSimFilesError)
                    Return Nothing
                End If

            Case SIM_FSX

                appPath = txtFSXRootFolder.Text
                If Not File.Exists(appPath & My.Resources.strP3DEffectsFile) _
                    OrElse Not File.Exists(appPath & My.Resources.strP3DMaterialsDefFile) _
                    OrElse Not File.Exists(appPath & My.Resources.strP3DSceneryConfigFile) Then
                    Dim msg As MsgBoxResult = MsgBox(My.Resources.msgP3DFilesError, MsgBoxTopMost Or MsgBoxStyle.MsgBoxSetForeground, My.Resources.ttlSimFilesError)
                    Return Nothing
                End If

            Case SIM_XPLANE

                ' X-Plane is not checked for files here. Callers that need a file must check it
                ' themselves.
                appPath = txtXPlaneRootFolder.Text

            Case Else
                appPath = ""
                Dim result As MsgBoxResult = MsgBox(My.Resources.msgInvalidSimID, MsgBoxTopMost Or MsgBoxStyle.MsgBoxSetForeground, My.Resources.msgCantDetermineSim)
                ' Nothing, never an empty string, tells callers that the simulator path is
                ' unusable. The user has already been told why.
                Return Nothing

        End Select

        Return appPath

    End Function

    ''' <summary>Updates the lblTaxiwayPercentDone form with the current progress.</summary>
    ''' <param name="percentDone">As Integer: the new number to show. Must be within 0 to 100.</param>
    ''' <remarks></remarks>
    Private Sub TaxiwayBulkPercentUpdate(ByVal percentDone As Integer)
        ' The value is appended as given. Nothing here enforces the 0 to 100 range.
        lblTaxiwayPercentDone.Text = My.Resources.msgPercentDone & percentDone
    End Sub

    ''' <summary>Updates the lblGatesPercentDone form with the current progress.</summary>
    ''' <param name="percentDone">As Integer: the new number to show. Must be within 0 to 100.</param>
    ''' <remarks></remarks>
    Private Sub GatesBulkPercentUpdate(ByVal percentDone As Integer)
        SetText(My.Resources.msgGatesPercentDone & percentDone, Me.lblGatesPercentDone)
    End Sub

    ''' <summary>Event handler that picks up when the installation of xpDBEditor is completed and starts the import.</summary>
    ''' <param name="sender">Process: the installer process, started with EnableRaisingEvents = True.</param>
    ''' <param name="e">Not used: instance of EventArgs.</param>
    ''' <remarks>Called by: IsInstallerNeeded.</remarks>
    Private Sub InstallerExited(sender As Process, e As EventArgs)

        ' On success, StartImportWorkers clears importMode and selectedAirportFolder itself. On
        ' any nonzero exit code they are cleared here, so a later action does not reuse them.
        If sender.ExitCode = 0 Then
            StartImportWorkers()
            Exit Sub
        End If
        importMode = Nothing
        selectedAirportFolder = Nothing
    End Sub



    ''' <summary>Starts the background workers that read the X-Plane gates or taxiways, for all airports or the selected one.</summary>
    Private Sub StartXPImportWorkers()
        Select Case importMode
            Case IMPORT_GATES
                If String.IsNullOrEmpty(Me.selectedAirportFolder) Then
                    bkgwkrReadXPAllGates.WorkerReportsProgress = True
                    ' If a worker is already running, the request is ignored rather than queued.
                    If Not bkgwkrReadXPAllGates.IsBusy Then
                        bkgwkrReadXPAllGates.RunWorkerAsync()
                    End If
                Else
                    bkgwkrReadXPAptGates.WorkerReportsProgress = True
                    If Not bkgwkrReadXPAptGates.IsBusy Then
                        bkgwkrReadXPAptGates.RunWorkerAsync()
                    End If
                End If
            Case IMPORT_TAXIWAYS
                If String.IsNullOrEmpty(Me.selectedAirportFolder) Then
                    bkgwkrReadXPAllTaxiways.WorkerReportsProgress = True
                    If Not bkgwkrReadXPAllTaxiways.IsBusy Then
                        bkgwkrReadXPAllTaxiways.RunWorkerAsync()
                    End If
                Else
                    bkgwkrReadXPAptTaxiways.WorkerReportsProgress = True
                    If Not bkgwkrReadXPAptTaxiways.IsBusy Then
                        bkgwkrReadXPAptTaxiways.RunWorkerAsync()
                    End If
                End If
        End Select
        ' RunWorkerAsync returns immediately, so the mode and folder are cleared while the workers
        ' may still be running.
        Me.importMode = Nothing
        Me.selectedAirportFolder = Nothing
    End Sub

    ''' <summary>Starts the background workers that read the gates, taxiways or centers, for all airports or the selected one.</summary>
    Private Sub StartImportWorkers()

        Select Case importMode
            Case IMPORT_GATES
                If String.IsNullOrEmpty(Me.selectedAirportFolder) Then
                    bkgwkrReadAllGates.WorkerReportsProgress = True
                    If Not bkgwkrReadAllGates.IsBusy Then
                        bkgwkrReadAllGates.RunWorkerAsync()
                    End If
                Else
                    bkgwkrReadAptGates.WorkerReportsProgress = True
                    If Not bkgwkrReadAptGates.IsBusy Then
                        bkgwkrReadAptGates.RunWorkerAsync()
                    End If
                End If

            Case IMPORT_TAXIWAYS
                SetCursor(Cursors.WaitCursor, Me)
                If String.IsNullOrEmpty(Me.selectedAirportFolder) Then
                    bkgwkrReadAllTaxiways.WorkerReportsProgress = True
                    If Not bkgwkrReadAllTaxiways.IsBusy Then
                        bkgwkrReadAllTaxiways.RunWorkerAsync()
                    End If
                Else
                    ' Re-reading a user-modified airport can overwrite manual edits, so the user
                    ' must confirm first.
                    If curAirport.UserModified = True Then
                        If MsgBox(My.Resources.msgReadAllTaxiwaysMayLoseData, MsgBoxTopMost Or MsgBoxStyle.YesNo, My.Resources.ttlReadAllTaxiwayProcessing) = MsgBoxResult.No Then
                            Dim msg2 As MsgBoxResult = MsgBox(My.Resources.msgReadAllTaxiwaysCanceled, MsgBoxTopMost Or MsgBoxStyle.MsgBoxSetForeground, My.Resources.ttlReadAllTaxiwayCanceled)
                            ' The global in-progress flag is reset here because no worker will
                            ' start to reset it.
                            gTaxiMntImportInProgress = False
                            SetCursor(Cursors.Default, Me)
                            bkgwkrReadAptTaxiways.CancelAsync()
                            Exit Sub
                        End If
                    End If
                    bkgwkrReadAptTaxiways.WorkerReportsProgress = True
                    ' CancelAsync throws unless cancellation support is on, and the busy branch
                    ' below calls it.
                    bkgwkrReadAptTaxiways.WorkerSupportsCancellation = True
                    If Not bkgwkrReadAptTaxiways.IsBusy Then
                        bkgwkrReadAptTaxiways.RunWorkerAsync()
                    Else
                        ' A second request while the worker is busy cancels the running read
                        ' instead of starting another.
                        bkgwkrReadAptTaxiways.CancelAsync()
                    End If
                End If

            Case IMPORT_CENTERS
                bkgwkrReadCenters.WorkerReportsProgress = True
                If Not bkgwkrReadCenters.IsBusy Then
                    ' The wait cursor is set only when a read actually starts.
                    SetCursor(Cursors.WaitCursor, Me)
                    bkgwkrReadCenters.RunWorkerAsync()
                End If
        End Select
        Me.importMode = Nothing
        Me.selectedAirportFolder = Nothing
    End Sub

    ''' <summary>Handles reloading the gates of all airports from the simulator scenery.</summary>
    ''' <param name="sender">Not used: the button click.</param>
    ''' <param name="e">Not used: event handler arguments.</param>
    ''' <remarks>Calls: GetP3DAppPath, StartImportWorkers</remarks>
    Private Sub btnImportGatesAllAirports_Click(sender As Object, e As EventArgs) Handles btnImportGatesAllAirports.Click
        ' A Nothing folder makes StartImportWorkers read every airport instead of one.
        selectedAirportFolder = Nothing
        importMode = IMPORT_GATES
        Dim msg As MsgBoxResult
        ' When the warning is turned off, the reload proceeds as if the user answered Yes.
        If showImportWarning Then
            msg = MsgBox(My.Resources.msgThisWillReloadGatesFromAllAirports, MsgBoxTopMost Or MsgBoxStyle.MsgBoxSetForeground Or MsgBoxStyle.YesNo, My.Resources.ttlImportGatesFromAllAirports)
        Else
            msg = MsgBoxResult.Yes
        End If
        If msg = MsgBoxResult.Yes Then
            ' gAppPath is shared state and is overwritten even when the result is Nothing.
            gAppPath = GetP3DAppPath()
            If gAppPath IsNot Nothing Then
                ' X-Plane's gates are read from the apt.dat in its folder.
                If m_simulatorImportFolder = SIM_XPLANE Then
                    StartXPImportWorkers()
                    Exit Sub
                End If
                If Not File.Exists(gAppPath & My.Resources.strP3DMaterialsDefFile) Then
                    Dim msg1 As MsgBoxResult = MsgBox(My.Resources.msgP3DMaterialsFileNotFound, MsgBoxTopMost Or MsgBoxStyle.MsgBoxSetForeground, My.Resources.ttlFileNotFound)
                    Exit Sub
                End If
                StartImportWorkers()
            End If
        End If
    End Sub

    ''' <summary>Handles the selection of the Earth centers file, then reads it and imports the centers.  Takes no parameters because it asks the user for a file.</summary>
    ''' <remarks>Calls: StartImportWorkers</remarks>
    Private Sub btnImportARTCCs_Click(sender As Object, e As EventArgs) Handles btnImportARTCCs.Click
        selectedAirportFolder = Nothing
        importMode = IMPORT_CENTERS
        ' This is an OK-only notice, not a choice. The import proceeds whatever the user does with
        ' it.
        MsgBox(My.Resources.msgThisWillReplaceTheAirlinesAssociatedWithEveryGate, MsgBoxTopMost Or MsgBoxStyle.MsgBoxSetForeground, My.Resources.ttlWarning)
        dlgOpenFile.Filter = My.Resources.strxmlFiles
        If dlgOpenFile.ShowDialog() = DialogResult.OK Then
            Dim fileName As String = dlgOpenFile.FileName
            If File.Exists(fileName) Then
                ' The file name is lower-cased before the comparison, so the resource must be
                ' lower case for any file to match.
                If Path.GetFileName(fileName).ToLower.EndsWith(My.Resources.strEarthCentersFile) Then
                    ' The chosen path is passed to the centers worker through airportFileName.
                    airportFileName = fileName
                    StartImportWorkers()
                    Exit Sub
                End If
            End If
            ' Reached both for a missing file and for a wrong file name. Cancelling the dialog
            ' shows nothing.
            Dim msg1 As MsgBoxResult = MsgBox(My.Resources.msgFileNameIsNotEarthCenterXML, MsgBoxTopMost Or MsgBoxStyle.MsgBoxSetForeground, My.Resources.ttlInvalidFile)
        End If
    End Sub


    Private Sub btnSaveAirlines_Click(sender As Object, e As EventArgs) Handles btnSaveAirlines.Click
        ' EndEdit commits any pending grid edit, so the save includes the row being typed in.
        bsAirlines.EndEdit()
        Dim result As Object = FlightData.SaveAirlinesCodes()
        Dim favoriteAirlines As SortableBindingList(Of Airline) = FlightData.FavoriteAirlines
        favoriteAirlines.OrderBy(Function(a) a.Name)
        ' Rebuilding the list drops every check mark, so the current gate's assignments are
        ' re-applied below.
        Me.chklbGateAirlines.Items.Clear()
        Me.chklbGateAirlines.Items.AddRange(GetFavoriteAirlines().ToArray)
        Me.chklbGateAirlines.DisplayMember = "Name"
        ' Need to reassign on current airline too, but we may be showing Favorite airlines in an alternate list, so just do current
        Dim g As Gate = CType(Me.bsGates.Current, Gate)
        If Not g Is Nothing Then
            For Each checkedItem In Me.chklbGateAirlines.CheckedIndices
                Me.chklbGateAirlines.SetItemChecked(checkedItem, False)
            Next
            For Each a As Airline In g.AssignedAirlines
                ' IndexOf matches by Equals. Assigned airlines that are not in the favourite list
                ' return -1 and stay unshown.
                Dim idx As Integer = Me.chklbGateAirlines.Items.IndexOf(a)
                If idx > -1 Then
                    Me.chklbGateAirlines.SetItemChecked(idx, True)
                End If
            Next
        End If
    End Sub

End Class
