Option Explicit On

Imports System.Data.Entity.Migrations
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports P2A2021.P2ADataModel

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Overlay for taxiway related markers and routes
    ''' </summary>
    ''' <remarks></remarks>

    Private mfTaxiwayPointShown As Boolean

    ''' <summary>
    ''' Instance of data model object
    ''' </summary>
    ''' <remarks></remarks>
    Friend m_dataCtx As P2ADataModelContainer

    Private msMSFSLayoutPath As String
    Private mnGatesProcessed As Integer

    Private mobjShowLblState As Object

    Private Function GetActiveGatesForAirport(actv_cApt As Airport, actv_sLayoutPath As String, actv_bwLayout As System.ComponentModel.BackgroundWorker) As List(Of Gate)
        Dim actv_curGate As Gate
        Dim lstRetGates As New List(Of Gate)
        ' Only lines containing "Position" are kept; everything else in the layout data is
        ' ignored.
        Dim fileSim As List(Of String) = GetGatesFromMSFSLayout(actv_sLayoutPath, actv_cApt.ICAO_Code)
        Dim lstTaxiways = (From lt In fileSim
                           Where lt.Contains("Position")
                           Select lt).ToList()
        mnGatesProcessed = 0
        If lstTaxiways.Count = 0 Then Return lstRetGates
        ' VB's / gives a Double, so this is the number of entries per one percent of progress.
        ' With 250 entries it is 2.5; with 50 entries it is 0.5.
        Dim taxiwayProgress = lstTaxiways.Count / 100
        actv_bwLayout.ReportProgress(0)
        For actv_Idx = 0 To lstTaxiways.Count - 1                                       'Loop thru entries
            mnGatesProcessed += 1
            ' Mod on a Double fires about once per percent. With a step of 2.5 it fires on entries
            ' 3, 5, 8 and 10. With a step below 1 every remainder is 0, so it fires on every
            ' entry.
            If (mnGatesProcessed Mod taxiwayProgress) < 1 Then
                Dim gtsSaved = c66196d167ec480b5a0ee30c3b1a39dc1.SaveChanges()
                ' The Double is rounded to Integer on the way in. With a step of 2.5, entry 3
                ' reports 1 and entry 250 reports 100.
                actv_bwLayout.ReportProgress(mnGatesProcessed / taxiwayProgress)
            End If
            ' Empty entries are dropped, so repeated tabs do not shift the field numbers.
            Dim actv_taxiwayfields = lstTaxiways(actv_Idx).Split(New String() {vbTab}, StringSplitOptions.RemoveEmptyEntries)    'Parse into fields
            ' A "Name" line starts a new gate. It needs at least five fields. Any "medium" in
            ' field 4, in any case, gives Gate_Medium; every other value gives Ramp_GA.
            If actv_taxiwayfields(0) = "Name" Then                                      'If first field equals "Name"
                actv_curGate = New Gate With {
                    .Position = New GeoPoint(Single.Parse(actv_taxiwayfields(1)), Single.Parse(actv_taxiwayfields(2))),
                    .Airport = actv_cApt,
                    .Type = IIf(actv_taxiwayfields(4).ToLower = "medium", ParkingAreaType.Gate_Medium, ParkingAreaType.Ramp_GA)
                }
                lstRetGates.Add(actv_curGate)
                If actv_taxiwayfields.Count > 5 Then
                    If actv_taxiwayfields(5).ToLower.Contains("fsdreamteam") Then
                        actv_curGate.AircraftType = "A380"
                    End If
                End If
                If actv_taxiwayfields.Count > 6 Then
                    Dim sName As New Text.StringBuilder
                    For nCntr = 6 To actv_taxiwayfields.Count - 1
                        ' Each part is followed by a tab, so the stored name keeps a trailing tab.
                        sName.Append(actv_taxiwayfields(nCntr) + vbTab)
                    Next
                    actv_curGate.Name = sName.ToString
                Else
                    actv_curGate.Name = "NONAME"
                End If
            Else
                ' Attribute lines carry their kind in field 2 and their value in field 1. They
                ' always modify the gate from the latest "Name" line, so a "Name" line must come
                ' before them.
                Select Case actv_taxiwayfields(2)
                    Case "standType"
                        ' This compares the enum's numeric value. Renumbering ParkingAreaType
                        ' changes which branch runs here and in the checks below.
                        If CType(actv_curGate.Type, Integer?) = 9 Then
                            Select Case actv_taxiwayfields(1)
                                ' These values match case-sensitively, unlike field 4. Unlisted
                                ' values leave the type unchanged.
                                Case "Small", "Light"
                                    actv_curGate.Type = ParkingAreaType.Gate_Small
                                Case "Medium", "Standard"
                                    actv_curGate.Type = ParkingAreaType.Gate_Medium
                                Case "Large", "Heavy"
                                    actv_curGate.Type = ParkingAreaType.Gate_Heavy
                            End Select
                        Else
                            'GA gates
                            Select Case actv_taxiwayfields(1)
                                Case "Small"
                                    actv_curGate.Type = ParkingAreaType.Ramp_GA_Small
                                Case "Light"
                                    actv_curGate.Type = ParkingAreaType.Ramp_GA_Medium
                                Case "Medium"
                                    actv_curGate.Type = ParkingAreaType.Ramp_GA_Large
                            End Select
                        End If
                    Case "Category"
                        If CType(actv_curGate.Type, Integer?) = 9 Then
                            'gate
                            If actv_curGate.AircraftType = "A380" Then
                                actv_curGate.Type = ParkingAreaType.Gate_Heavy
                            Else
                                Select Case actv_taxiwayfields(1)
                                    Case "Small", "Light"
                                        actv_curGate.Type = ParkingAreaType.Gate_Small
                                    Case "Medium", "Standard"
                                        actv_curGate.Type = ParkingAreaType.Gate_Medium
                                    Case "Large", "Heavy"
                                        actv_curGate.Type = ParkingAreaType.Gate_Heavy
                                End Select
                            End If
                        Else
                            actv_curGate.Type = ParkingAreaType.Ramp_GA_Large
                        End If
                        If actv_taxiwayfields.Count > 3 Then
                            Dim gateAirlines As List(Of String) = actv_taxiwayfields.ToList
                            ' Fields 0 to 2 are line tags, so the airline codes start at field 3.
                            ' A later "Category" or "TerminalNodeNames" line replaces earlier
                            ' codes.
                            gateAirlines.RemoveRange(0, 3)
                            actv_curGate.AirlineCodes = gateAirlines
                        End If
                    Case "GroundEquipment"
                        If CType(actv_curGate.Type, Integer?) = 1 Then
                            'Military cargo ramp
                            actv_curGate.Type = ParkingAreaType.Ramp_Mil_Cargo
                        End If
                    Case "TerminalNodeNames"
                        If CType(actv_curGate.Type, Integer?) = 1 Then
                            'Cargo ramp
                            actv_curGate.Type = ParkingAreaType.Ramp_Cargo
                        End If
                        If actv_taxiwayfields.Count > 3 Then
                            Dim gateAirlines As List(Of String) = actv_taxiwayfields.ToList
                            gateAirlines.RemoveRange(0, 3)
                            actv_curGate.AirlineCodes = gateAirlines
                        End If
                End Select
            End If
        Next
        Return lstRetGates
    End Function

    Private Sub bkgwkrReadXPAptGates_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bkgwkrReadXPAptGates.DoWork
        ' Every exit path must clear this flag again; inside the Try the Finally does it.
        gTaxiMntImportInProgress = True
        Dim actv_BWObj As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        If CurAirport Is Nothing Then
            gTaxiMntImportInProgress = False
            ' 65536 and 262144 are the Win32 foreground and topmost flags. They keep a dialog
            ' raised from the worker thread in front of the form.
            MsgBox("There is no airport selected.  Please select an airport and then try again.", 0 + 65536 + 262144, "No Airport Selected")
            Exit Sub
        End If

        Dim actv_cApt As Airport = CurAirport
        With actv_cApt
            If .UserModified Then
                ' 4 requests Yes and No buttons.
                If MsgBox("You have made changes to this airport's gate data.  Existing information will be lost if you continue." & vbCr &
                            "Do you wish to continue?", 4 + 65536 + 262144, "Existing User Changes Exist") = MsgBoxResult.No Then
                    gTaxiMntImportInProgress = False
                    MsgBox("Import canceled.", MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxSetForeground, "Import Canceled")
                    Exit Sub
                End If
            End If
            If mfTaxiwayPointShown Then .UserModified = False

            Dim actv_sICAO As String = .ICAO_Code
            mCurGate = Nothing
            Dim sLayoutPath As String = GetMSFSLayoutPath(actv_sICAO)
            ' The default paths are tried in order. If none exists, the last one is kept and the
            ' check below reports the missing file.
            If String.IsNullOrEmpty(sLayoutPath) Then
                sLayoutPath = msMSFSLayoutPath & P2A_MSDATA_DEFLT_PATH
                If Not IO.File.Exists(sLayoutPath) Then sLayoutPath = msMSFSLayoutPath & P2A_MSDATA_DEFLT_PATH2
                If Not IO.File.Exists(sLayoutPath) Then sLayoutPath = msMSFSLayoutPath & P2A_MSDATA_DEFLT_PATH3
            End If
            Try
                If IO.File.Exists(sLayoutPath) Then
                    'We have a layout file so proceed
                    If String.IsNullOrEmpty(gDataDirectory) Then gDataDirectory = IO.Path.GetDirectoryName(Application.ExecutablePath) & My.Resources.strDefaultDataDir
                    Dim sTmpDataPath As String = gDataDirectory & "\" & .ICAO_Code & XODR_FILE_EXT
                    If Not IO.Directory.Exists(IO.Path.GetDirectoryName(sTmpDataPath)) Then IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sTmpDataPath))
                    ' An existing data file is not overwritten; GetNewFileName supplies another
                    ' name.
                    If IO.File.Exists(sTmpDataPath) Then sTmpDataPath = GetNewFileName(IO.Path.GetDirectoryName(sTmpDataPath), IO.Path.GetFileNameWithoutExtension(sTmpDataPath), IO.Path.GetExtension(sTmpDataPath))
                    ' Gates are parsed from sLayoutPath either way. The answer only decides
                    ' whether to go on.
                    If Not GenerateXODRFileMSFS(.ICAO_Code, sTmpDataPath) Then
                        If MsgBox("Error encountered creating file." & vbCr &
                                    "Do you wish to continue processing existing file instead?", 4 + 262144, "Error Creating File") = MsgBoxResult.No Then
                            gTaxiMntImportInProgress = False
                            Exit Sub
                        End If
                    End If
                    Dim lstGates As List(Of Gate) = GetActiveGatesForAirport(actv_cApt, sLayoutPath, actv_BWObj)
                    ' Resetting the count to 0 makes RunWorkerCompleted skip the save and the map
                    ' switch.
                    If lstGates.Count = 0 Then
                        mnGatesProcessed = 0
                        gTaxiMntImportInProgress = False
                        MsgBox("No gates were identified in the selected data file.  Import canceled.", 0 + 65536 + 262144, "No Gates Found for Import")
                        Exit Sub
                    End If

                    mnGatesProcessed = lstGates.Count
                    actv_BWObj.ReportProgress(90)
                    ' Old points are removed before the new gates are added. Nothing is written
                    ' until RunWorkerCompleted saves.
                    RemoveExistingAircraftGroundPoints(actv_sICAO)
                    For Each tmpGate As Gate In lstGates
                        c66196d167ec480b5a0ee30c3b1a39dc1.Gates.Add(tmpGate)
                    Next
                    mnGatesProcessed = lstGates.Count
                    actv_BWObj.ReportProgress(100)
                Else
                    actv_BWObj.ReportProgress(0)
                    MsgBox("The required data file does not exist." & vbCr &
                            "If you are using a different sim, simply disregard this message.", 0 + 65536 + 262144, "Data File Not Found")
                End If
            Catch ex As Exception
                ' Errors are only traced, not rethrown, so the completion handler gets no error.
                Trace.WriteLine("Error importing gates: " & ex.ToString & vbTab & Now.ToString)
                Trace.WriteLine(ex.ToString)
            Finally
                gTaxiMntImportInProgress = False
            End Try
        End With
    End Sub

    Private Sub bkgwkrReadXPAptGates_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bkgwkrReadXPAptGates.ProgressChanged
        ' BackgroundWorker raises this on the thread that started it, so the labels can be set
        ' here. mnGatesProcessed is read while the worker may still be changing it.
        Call SetText("Gates Done: " & e.ProgressPercentage.ToString, lblGatesPercentDone)
        Call SetText("Gates Processed: " & mnGatesProcessed.ToString, lblGatesProcessed)
    End Sub

    Private Sub bkgwkrReadXPAptGates_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bkgwkrReadXPAptGates.RunWorkerCompleted
        'If the thread was cancelled, mnGatesProcessed will have been reset to 0.  Check for this!
        If mnGatesProcessed <> 0 Then
            'We have some work to do here.
            gTaxiMntImportInProgress = False

            'Changes are not saved at this point!
            Dim rowsaffected = c66196d167ec480b5a0ee30c3b1a39dc1.Database.ExecuteSqlCommand("DELETE FROM Gate WHERE AircraftType IS NULL AND Id IN (Select Min(Id) FROM Gate GROUP BY Position, AirportID, Name, Type, SignCode, SignName, PushBack, PlashedSnowDepth, FloodDepth, Width, Radius, Height, AircraftType, SpecificPlane, PltFullName, PltTitle, PltNbr)")
            ' This writes all pending context changes, including the gates added in DoWork.
            Dim shitload = c66196d167ec480b5a0ee30c3b1a39dc1.SaveChanges()
            Dim p = MsgBox("Gate Processing Completed." & vbCr & "Switching to map for verification.", 0 + 65536 + 262144, vbNullString)
            Call RefreshGMap()
            If Not CurAirport Is Nothing Then
                ' The airport is fetched again by ICAO code so the bindings below show the saved
                ' gates.
                CurAirport = FetchAptFromSQL(CurAirport.ICAO_Code)
                txtICAO.Text = CurAirport.ICAO_Code
                bsTaxiPaths.ResetBindings(False)
                bsTaxiPoints.ResetBindings(False)
                bsGates.ResetBindings(False)
                Call InitializeClearMap()
                tabsMain.SelectedTab = tabMap
            End If
        End If
    End Sub

    Private Sub numPrefRwyCrosswind_Validated(sender As Object, e As EventArgs) Handles numPrefRwyCrosswind.Validated
        'Save setting
        gPrefRwyCrosswind = numPrefRwyCrosswind.Value
        ' The value is stored on every validation, not only when the form closes.
        gAppDataMgr.SetValue("PrefRwyCrosswind", gPrefRwyCrosswind, True)
    End Sub

    Private Sub numPrefRwyTailwind_Validated(sender As Object, e As EventArgs) Handles numPrefRwyTailwind.Validated
        'save setting
        gPrefRwyTailwind = numPrefRwyTailwind.Value
        gAppDataMgr.SetValue("PrefRwyTailwind", gPrefRwyTailwind, True)
    End Sub

    Private Sub ShowRwyNames(actv_cApt As Airport)
        If actv_cApt Is Nothing Then Return
        If actv_cApt.Runways.Count > 0 Then
            ' With no runways the state and button text are left unchanged.
            mobjShowLblState = True
            btnShowRwyNames.Text = "Hide Runway Names"

            Dim objBoldFont = New Drawing.Font(P2A_FONT_GOOGLE, 12, FontStyle.Bold)
            For Each actv_rwy As Runway In actv_cApt.Runways
                ' A runway is skipped only when it is neither takeoff nor landing; a null flag
                ' counts as False.
                If Not actv_rwy.Takeoff.GetValueOrDefault Then If Not actv_rwy.Landing.GetValueOrDefault Then Continue For
                With actv_rwy
                    Dim sRunwayName As String = .Name
                    Dim objMarker As New GMapMarkerText(.PositionLatLon, sRunwayName, objBoldFont, Drawing.Brushes.Gold, True, Drawing.Color.DarkBlue)
                    GMapAddMarkerToOverlay(GMap1, overlayRunways, objMarker)
                End With
            Next
            Call GMapRefresh(GMap1)
        End If
    End Sub

    Private Sub HideRwyNames()
        ' This clears every marker on the overlay, not just runway labels.
        overlayRunways.Clear()
        mobjShowLblState = False
        btnShowRwyNames.Text = "Show Runway Names"
    End Sub
    Private Sub btnShowRwyNames_Click(sender As Object, e As EventArgs) Handles btnShowRwyNames.Click
        If CurAirport Is Nothing Then Exit Sub
        ' A state of Nothing converts to False, so the first click shows the names.
        If CType(mobjShowLblState, Boolean) Then
            Call HideRwyNames()
        Else
            Call ShowRwyNames(CurAirport)
        End If
    End Sub

    Private Sub txtGateName_Validated(sender As Object, e As EventArgs) Handles txtGateName.Validated
        bsGates.ResetBindings(False)
    End Sub

    Private Sub btnUndoChanges_Click(sender As Object, e As EventArgs) Handles btnUndoChanges.Click
        Call UndoChanges()
    End Sub
End Class
