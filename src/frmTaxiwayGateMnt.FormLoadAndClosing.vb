' Handles the taxiway and gate maintenance window's loading, closing and switching of the current
' airport, plus helpers that run UI work on the form's thread. Load fills the enum pickers, builds
' the map overlays, picks the airport from a global code or a reopened airport object, then
' restores saved preferences into the controls. Assigning CurAirport rebinds every binding source
' to that airport's collections read from mBaseDb and redraws the map. Closing can be cancelled by
' a running import or by missing landing and takeoff runways. Otherwise pending context changes
' are saved or rolled back before the shared airport copy is refreshed.
Option Explicit On
Option Infer Off
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms.Markers
Imports FSI = FlightSimInterfaces
Imports System.ServiceModel
Imports System.Threading
Imports System.Data.Entity
Imports Equin.ApplicationFramework

Imports DAO = P2A2021_DAO

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set label value in UI thread
    ''' </summary>
    ''' <param name="lbl"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub SetLabelValue(ByVal lbl As Label, ByVal value As String)
        ' From a worker thread the method calls itself again through Invoke on the label's thread
        ' and waits for it; that second call takes the Else branch and sets the text.
        If lbl.InvokeRequired Then
            lbl.Invoke(New SetLabelValueInvoker(AddressOf SetLabelValue), New Object() {lbl, value})
        Else
            lbl.Text = value
        End If
    End Sub

    Public Property SynchContext As WindowsFormsSynchronizationContext

    ''' <summary>
    ''' Action on binding source control in UI thread
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="control"></param>
    ''' <param name="Action"></param>
    ''' <remarks></remarks>
    Public Sub UIBindingSourceAction(Of T As BindingSource)(control As T,
                                          Action As Action(Of BindingSource))
        ' Send runs the action synchronously on the captured context and blocks the caller until
        ' it finishes; SynchContext must be assigned before any call, as calling Send on Nothing
        ' throws a NullReferenceException.
        SynchContext.Send(New System.Threading.SendOrPostCallback(
                              Sub()

                                  Action(control)
                              End Sub), Nothing)
    End Sub

    ''' <summary>
    ''' Action on control in UI thread
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="control"></param>
    ''' <param name="Action"></param>
    ''' <remarks></remarks>
    Public Sub UIAction(Of T As Control)(control As T,
                                      Action As Action(Of Control))
        ' Same pattern as UIBindingSourceAction, but the target is any control rather than a
        ' BindingSource.
        SynchContext.Send(New System.Threading.SendOrPostCallback(
                              Sub()
                                  Action(control)
                              End Sub), Nothing)
    End Sub

    Private Sub SetCursor(c As Cursor, frm As Form)
        ' Uses the same self-invoking pattern as SetLabelValue, so the cursor can be changed from
        ' any thread.
        If frm.InvokeRequired Then
            frm.Invoke(New SetCursorInvoker(AddressOf SetCursor), New Object() {c, frm})
        Else
            frm.Cursor = c
        End If

    End Sub

    ''' <summary>
    ''' Replaces the database context with a fresh one and fetches the current airport again from
    ''' it, so the bound entities belong to the live context; any failure is only written to the
    ''' trace.
    ''' </summary>
    Private Sub RefreshAirports()
        Try
            ' The code is read before the old context is disposed; when no airport is selected,
            ' CurAirport is left untouched after the context is replaced.
            Dim cur_icao As String = ""
            If CurAirport IsNot Nothing Then
                cur_icao = CurAirport.ICAO_Code
            End If
            mBaseDb.Dispose()
            mBaseDb = New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)

            If Not String.IsNullOrEmpty(cur_icao) Then
                CurAirport = FetchAptFromSQL(cur_icao)
            End If

        Catch ex As Exception
            Trace.WriteLine(My.Resources.frmMainFailedRefreshDBContext & ex.ToString & " @ " & Now.ToString)
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Private _curAirport As Airport
    Public Property CurAirport As Airport
        Get
            Return _curAirport
        End Get
        Set(value As Airport)

            ' Nothing clears the bound data and returns before the wait cursor is shown, so no
            ' cursor reset is needed on this path.
            If value Is Nothing Then
                ResetAirportData()
                _curAirport = Nothing
                Return
            End If

            SetCursor(Cursors.WaitCursor, Me)
            _curAirport = value

            If CurAirport IsNot Nothing Then
                CurAirport.baseDBContext = True

                ' Gates are bound before the airport, so mono does not hand bsGates the airport itself;
                ' runways are detached, as mono reads the airport list's Current at -1 after ResetAirportData.
                bsGates.DataMember = "" : bsGates.DataSource = CurAirport.Gates.ToList
                bsRunways.DataMember = ""
                bsAirports.DataSource = CurAirport

                ' False tells bound controls that only values changed and the schema is the same,
                ' so they re-read the new airport's fields.
                bsAirports.ResetBindings(False)
                ' Mono's BindingSource drops the designer's DataMember when DataSource is set after it
                ' (the lists then hold the airport itself): they are bound again to the new airport's.
                ' Taxi points, paths and gates are bound as copied lists, as Windows copies a non-list collection
                ' (the window adds and removes each item in both); mono keeps the old list when one is empty.
                bsTaxiPoints.DataSource = CurAirport.TaxiPoints.ToList
                bsTaxiPaths.DataSource = CurAirport.TaxiPaths.ToList
                ' The controllers tab: the airport's user-defined controllers, else those of its database.
                Dim userCtlrs As List(Of ATCController) = FlightData.GetUserDefinedCtlrs(CurAirport.ICAO_Code)
                ' An airport with two user-defined controllers shows those two; with none, the
                ' list falls back to a copy of the airport's own ATCControllers.
                bsAptCtlrs.DataMember = "" : bsAptCtlrs.DataSource = If(userCtlrs.Count > 0, userCtlrs, CurAirport.ATCControllers.ToList)
                ' DataMember is cleared before it is set to Runways, so the binding is rebuilt for
                ' the new airport even when the member name was already Runways.
                bsRunways.DataMember = "" : bsRunways.DataMember = "Runways"

                RefreshMap()

                RefreshCurAirport()
            Else
                ResetAirportData()

                Dim intResult As MsgBoxResult = MsgBox("No airport data could be found for airport " & value.ICAO_Code & ". " &
                       "Please import the parking areas for this airport using the Airport Information Mangager (AIM).",
                       CType(&H40000, MsgBoxStyle))
            End If
            ' Runs after all bindings and the map refresh, for every non-Nothing airport.
            CurAirport.InitCtlrs(False)

            SetCursor(Cursors.Default, Me)
        End Set
    End Property

    ''' <summary>
    ''' Each overlay is kept in a field before it is added to GMap1, so code elsewhere draws into
    ''' these same instances; the four combo boxes list every value of their enums.
    ''' </summary>
    Private Sub InitGMap()
        GMapSetMapProvider(GMap1, gSatelliteMapSource)
        ' ServerAndCache loads map tiles from the provider and keeps them in the local cache.
        GMaps.Instance.Mode = AccessMode.ServerAndCache

        GMapSetDragButton(GMap1, MouseButtons.Left)

        gPlaneIconGoldAirborne = My.Resources.airplaneGold32
        gPlaneIconGoldOnGround = My.Resources.airplaneGold16

        overlayDefPlanes = New GMapOverlay("planes")
        overlayOnlyOnePlane = New GMapOverlay("NearestPlaneToMouse")
        TaxiwayOverlay = New GMapOverlay("Taxiways")
        overlayRunways = New GMapOverlay("Runways")
        GateOverlay = New GMapOverlay("Parking")
        overlayImportedAreas = New GMapOverlay("ImportedAreas")
        overlayAdditional = New GMapOverlay("AdditionalOverlay")
        GMap1MarkersOverlay = New GMapOverlay("Route")

        GMapAddOverlay(GMap1, TaxiwayOverlay)
        GMapAddOverlay(GMap1, overlayDefPlanes)
        GMapAddOverlay(GMap1, overlayOnlyOnePlane)
        GMapAddOverlay(GMap1, overlayRunways)
        GMapAddOverlay(GMap1, GateOverlay)
        GMapAddOverlay(GMap1, overlayImportedAreas)
        GMapAddOverlay(GMap1, overlayAdditional)
        GMapAddOverlay(GMap1, GMap1MarkersOverlay)

        cbTaxiPathType.DataSource = [Enum].GetValues(GetType(TaxiPathType))

        cbTaxiPointType.DataSource = [Enum].GetValues(GetType(TaxiPointType))

        cbGateType.DataSource = [Enum].GetValues(GetType(ParkingAreaType))
        cbSurfaceType.DataSource = [Enum].GetValues(GetType(SurfaceType))
    End Sub


    Private Sub frmAirportMnt_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try

            ' While an import is running, closing is refused and the form stays open.
            If gTaxiMntImportInProgress Then

                MsgBox(My.Resources.frmMainNoMoreChanges, MsgBoxStyle.MsgBoxSetForeground + CType(&H40000, MsgBoxStyle),
                       My.Resources.MsgBoxCaptionError)
                e.Cancel = True
                Return
            End If

            If CurAirport IsNot Nothing Then
                ' Only an airport with runways must have both a landing and a takeoff runway. For
                ' example, three runways with two landing and none for takeoff cancels the close,
                ' while an airport with no runways passes.
                If CurAirport.Runways.Count > 0 Then
                    If CurAirport.LandingRunways Is Nothing OrElse CurAirport.TakeoffRunways Is Nothing OrElse
                           CurAirport.LandingRunways.Count = 0 OrElse CurAirport.TakeoffRunways.Count = 0 Then
                        'must have landing and takeoff runway.
                        MsgBox(My.Resources.frmMainNeedLandTakeoffRwy,
                               MsgBoxStyle.MsgBoxSetForeground + CType(&H40000, MsgBoxStyle),
                               My.Resources.MsgBoxCaptionError)
                        e.Cancel = True
                        Return
                    End If
                End If
            End If


            ' When the form is being reopened, pending changes are left in the context and no save
            ' prompt is shown. Otherwise DialogResult is set to OK before the user chooses Yes to
            ' save or No to roll back.
            If mBaseDb.ChangeTracker.HasChanges AndAlso
                    Not gTaxiMntReopen Then
                DialogResult = DialogResult.OK
                SetCursor(Cursors.WaitCursor, Me)

                If MsgBox(My.Resources.frmMainYourModifyTaxiDB,
                          MsgBoxStyle.YesNo + MsgBoxStyle.MsgBoxSetForeground + CType(&H40000, MsgBoxStyle),
                          My.Resources.MsgBoxCaptionUserInput) = MsgBoxResult.Yes Then
                    mBaseDb.SaveChanges()
                Else
                    FlightData.RollBackChanges(mBaseDb)
                End If
                SetCursor(Cursors.Default, Me)
            End If

            ' After saving or rolling back, the airport is marked as user-modified and the copy
            ' held by FlightData reloads its taxiways, gates and runways; GetAirport may return
            ' Nothing, and then nothing is refreshed.
            If CurAirport IsNot Nothing Then

                CurAirport.UserModified = True
                Dim apt As Airport = FlightData.GetAirport(CurAirport.ICAO_Code, False, True)
                If apt IsNot Nothing Then apt.RefreshTaxiwaysGatesRunways()

            End If
        Catch ex As Exception
            Trace.WriteLine(My.Resources.frmMainErrorOnAirportFormClose & ex.ToString)
        Finally
            ' Runs even when the save prompt or a save throws, so the wait cursor is never left on
            ' the form.
            SetCursor(Cursors.Default, Me)
        End Try
    End Sub


    Private Sub frmAirportMnt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The second column of dgCtlrs must be a combo column; otherwise the cast throws and
        ' loading stops.
        Dim col As DataGridViewComboBoxColumn = CType(dgCtlrs.Columns(1), DataGridViewComboBoxColumn)

        Dim ctlrtypes As List(Of ATCControllerType) = [Enum].GetValues(GetType(ATCControllerType)).Cast(Of ATCControllerType)().ToList
        col.DataSource = ctlrtypes

        lblRwyDesc.Text = My.Resources.frmMainLeftDimension

        InitGMap()

        tsmiAddTaxiPathSecondTaxiPt.Enabled = False


        ' A global airport code takes precedence over a reopened airport object; FetchAptFromSQL
        ' returns Nothing for an unknown code, which clears the airport data.
        If Not String.IsNullOrEmpty(gTaxiMntAptCode) Then
            'started from something other than the airport editor. 
            txtICAO.Text = gTaxiMntAptCode
            CurAirport = FetchAptFromSQL(gTaxiMntAptCode)
        ElseIf gInfoObject IsNot Nothing AndAlso TypeOf gInfoObject Is Airport Then
            'reopening a form with an existing object on a reopen. 
            CurAirport = FetchAptFromSQL(CType(gInfoObject.ICAO_Code, String))
            txtICAO.Text = CurAirport.ICAO_Code
        End If
        ' Both globals are cleared once used, so the next opening of the form starts fresh and
        ' closing prompts to save.
        gTaxiMntAptCode = ""
        gTaxiMntReopen = False

        Dim sorted As List(Of Airline) = Airlines.Where(Function(x) Not String.IsNullOrEmpty(x.ICAO_Code)).Select(Function(x) x).ToList

        ' The BindingListView wraps the Airlines list so the airline grid can sort and filter it
        ' without changing the list itself.
        _blvAirlines = New BindingListView(Of Airline)(Airlines)
        bsAirlines.DataSource = _blvAirlines

        ' Sorting and the checklist filter are switched off for the ICAO_Code column only; the
        ' toolbar is then given the grid's columns.
        adgvAirlines.SetSortEnabled(adgvAirlines.Columns("ICAO_Code"), False)
        adgvAirlines.SetFilterChecklistEnabled(adgvAirlines.Columns("ICAO_Code"), False)
        adgAirlineToolbar.SetColumns(adgvAirlines.Columns)

        ' The list of user-modified airports is a snapshot taken at load time, ordered by ICAO
        ' code, and does not update on its own.
        bsModifiedAirports.DataSource = (From a In mBaseDb.Airports
                                 Order By a.ICAO_Code
                                 Where a.UserModified = True
                                 Select a).ToList
        lbModifiedAirports.DisplayMember = NameOf(Airport.ICAO_Code)

        chklbGateAirlines.Items.AddRange(GetFavoriteAirlines().ToArray)
        chklbGateAirlines.DisplayMember = NameOf(Airline.ICAO_Code)

        comboAirlines.DataSource = GetFavoriteAirlines()
        comboAirlines.DisplayMember = NameOf(Airline.ICAO_Code)

        txtXPlaneRootFolder.Text = gXPlaneRootFolder
        txtP3DRootFolder.Text = gP3DRootFolder
        txtMSFSImportFolder.Text = gMSFSRootFolder
        txtFSXRootFolder.Text = gFSXRootFolder


        ' An empty string is the default when no preferred simulator was stored; it falls to the
        ' X-Plane case below.
        m_simulatorImportFolder = gAppDataMgr.GetValue(P2AAPPREG.PREFERRED_SIMULATOR, "")

        TopMost = gAppDataMgr.GetBooleanValue(P2AAPPREG.ALWAYS_ON_TOP, False)
        ' The button colour shows the always-on-top state: lime when on, white when off.
        If TopMost Then
            btnOnTop.ForeColor = Color.Lime
        Else
            btnOnTop.ForeColor = Color.White
        End If

        ' Any value that is not a known simulator name falls back to X-Plane.
        Select Case m_simulatorImportFolder
            Case SIM_P3D
                rbImportFromP3D.Checked = True
                btnImportGatesAllAirports.Visible = True
                btnImportTaxiwaysFromAllAirports.Visible = True
            Case SIM_MSFS
                rbImportFromMSFS.Checked = True
                btnImportGatesAllAirports.Visible = True
                btnImportTaxiwaysFromAllAirports.Visible = True
            Case SIM_FSX
                rbImportFromFSX.Checked = True
                btnImportGatesAllAirports.Enabled = True
                btnImportTaxiwaysFromAllAirports.Visible = True
            Case SIM_XPLANE
                rbImportFromXPlane.Checked = True
                btnImportGatesAllAirports.Visible = True
                btnImportTaxiwaysFromAllAirports.Visible = True
            Case Else
                rbImportFromXPlane.Checked = True
                btnImportGatesAllAirports.Visible = True
                btnImportTaxiwaysFromAllAirports.Visible = True
        End Select

        mbShowGateAirlines = gAppDataMgr.GetBooleanValue(P2AAPPREG.FILTER_GATE_BY_AIRLINE, False)
        chkGateAirlineFilter.Checked = mbShowGateAirlines
        mbShowGateTypes = gAppDataMgr.GetBooleanValue(P2AAPPREG.FILTER_GATE_BY_GATE_TYPE, False)
        chkGateTypeFilter.Checked = mbShowGateTypes
        ' comboGateTypes must already hold at least one item, since index 0 is out of range on an
        ' empty list.
        comboGateTypes.SelectedIndex = 0
        ' NumericUpDown throws when the stored value lies outside its Minimum and Maximum, so
        ' saved preferences must stay within those bounds.
        numPrefRwyCrosswind.Value = gPrefRwyCrosswind
        numPrefRwyTailwind.Value = gPrefRwyTailwind
    End Sub

    ''' <summary>
    ''' Returns the first airport whose ICAO code matches, or Nothing when none does; the query runs
    ''' against mBaseDb, so it reflects the context that RefreshAirports last created.
    ''' </summary>
    Private Function FetchAptFromSQL(ByVal ICAO As String) As Airport

        FetchAptFromSQL = (From a In mBaseDb.Airports
                           Where a.ICAO_Code = ICAO
                           Select a).FirstOrDefault

    End Function

End Class
