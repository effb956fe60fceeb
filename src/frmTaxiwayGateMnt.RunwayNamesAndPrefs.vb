' Finishes a background gate import, saves the preferred runway crosswind and tailwind limits, and
' toggles runway-name labels on the map. The progress handler reports percent and the shared
' counter mnGatesProcessed, and the completion handler treats that counter as its sign that an
' import finished rather than being cancelled. After a finished import it removes some gate rows,
' commits, reloads the current airport and switches to the map. ShowRwyNames and HideRwyNames
' share mobjShowLblState, which the button click reads to choose between them.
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

    ''' <summary>
    ''' Holds a Boolean in an Object; it starts as Nothing, which CType converts to False, so the
    ''' first click shows the names.
    ''' </summary>
    Private mobjShowLblState As Object



    Private Sub bkgwkrReadXPAptGates_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bkgwkrReadXPAptGates.ProgressChanged
        Call SetText("Gates Done: " & e.ProgressPercentage.ToString, lblGatesPercentDone)
        Call SetText("Gates Processed: " & mnGatesProcessed.ToString, lblGatesProcessed)
    End Sub

    ''' <summary>
    ''' Only the gate counter decides whether to act, so a completed run with zero gates is handled
    ''' like a cancelled one.
    ''' </summary>
    Private Sub bkgwkrReadXPAptGates_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bkgwkrReadXPAptGates.RunWorkerCompleted
        'If the thread was cancelled, mnGatesProcessed will have been reset to 0.  Check for this!
        If mnGatesProcessed <> 0 Then
            'We have some work to do here.
            gTaxiMntImportInProgress = False

            'Changes are not saved at this point!
            Dim rowsaffected = mBaseDb.Database.ExecuteSqlCommand("DELETE FROM Gate WHERE AircraftType IS NULL AND Id IN (Select Min(Id) FROM Gate GROUP BY Position, AirportID, Name, Type, SignCode, SignName, PushBack, PlashedSnowDepth, FloodDepth, Width, Radius, Height, AircraftType, SpecificPlane, PltFullName, PltTitle, PltNbr)")
            ' ExecuteSqlCommand runs its DELETE against the database at once, while SaveChanges
            ' commits whatever else the context is tracking.
            Dim shitload = mBaseDb.SaveChanges()
            Dim p = MsgBox("Gate Processing Completed." & vbCr & "Switching to map for verification.", 0 + 65536 + 262144, vbNullString)
            Call RefreshGMap()
            ' The airport is fetched again from SQL so the bound lists reflect the deleted and
            ' saved gates before the map is redrawn.
            If Not CurAirport Is Nothing Then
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

    ''' <summary>
    ''' Validated fires only after the value passes validation and focus leaves, so the global and
    ''' the stored setting stay in step.
    ''' </summary>
    Private Sub numPrefRwyCrosswind_Validated(sender As Object, e As EventArgs) Handles numPrefRwyCrosswind.Validated
        'Save setting
        gPrefRwyCrosswind = numPrefRwyCrosswind.Value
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
            ' The state and caption change only when runways exist, so an airport with none leaves
            ' the button unchanged.
            mobjShowLblState = True
            btnShowRwyNames.Text = "Hide Runway Names"

            ' One bold font object is shared by every runway label.
            Dim objBoldFont = New Drawing.Font(P2A_FONT_GOOGLE, 12, FontStyle.Bold)
            For Each actv_rwy As Runway In actv_cApt.Runways
                ' GetValueOrDefault turns a null into False, so a runway is skipped only when
                ' neither flag is True; Takeoff Nothing with Landing True is still labelled.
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
        ' Clearing the overlay removes the labels that ShowRwyNames added to it.
        overlayRunways.Clear()
        mobjShowLblState = False
        btnShowRwyNames.Text = "Show Runway Names"
    End Sub
    Private Sub btnShowRwyNames_Click(sender As Object, e As EventArgs) Handles btnShowRwyNames.Click
        If CurAirport Is Nothing Then Exit Sub
        If CType(mobjShowLblState, Boolean) Then
            Call HideRwyNames()
        Else
            Call ShowRwyNames(CurAirport)
        End If
    End Sub

    Private Sub txtGateName_Validated(sender As Object, e As EventArgs) Handles txtGateName.Validated
        ' Resetting the gate bindings makes the bound controls show the edited name.
        bsGates.ResetBindings(False)
    End Sub

    Private Sub btnUndoChanges_Click(sender As Object, e As EventArgs) Handles btnUndoChanges.Click
        Call UndoChanges()
    End Sub
End Class
