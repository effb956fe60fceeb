' Edits the ATC controllers of one airport through one entity context that lasts as long as the
' form. LoadAirport puts the airport into bsCtlrAirports, then LoadComboBox binds that airport's
' controllers, sorted by ShortName, to bsControllers, which feeds the controller and type combo
' boxes. Adding, deleting and retyping only change tracked entities. SaveChanges runs when the
' selected controller changes, tracked through mCurrentCtlr, or when a save button is pressed.
Imports System.Data.Common
Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure

Public Class frmEditFreq
    ''' <summary>
    ''' Every handler shares this context, so pending changes pile up across handlers until some
    ''' SaveChanges commits them.
    ''' </summary>
    Dim db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)

    Public Property CurrentAirportID As Integer
    Private Sub frmEditFreq_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The type list is the enum names in declaration order; SelectedIndex and Type are treated
        ' as the same number, which holds when the enum's values run from 0 in that order.
        bsCtlrTypes.DataSource = [Enum].GetNames(GetType(ATCControllerType))
        bsCtlrTypes.ResetBindings(False)
        LoadAirport(CurrentAirportID)
    End Sub
    Private Function GetAirport(ICAOcode As String) As Airport
        Dim CD = (From d In db.Airports
        Where d.ICAO_Code = ICAOcode).Select(Function(row) row).FirstOrDefault()

        Debug.Assert(CD.ICAO_Code = ICAOcode)
        Return CD
    End Function
    ''' <summary>
    ''' Include fills ATCControllers in the same query; Nothing comes back when no airport has this
    ''' id.
    ''' </summary>
    Private Function GetAirport(id As Integer) As Airport
        Dim CD = (From d In db.Airports.Include("ATCControllers")
        Where d.Id = id).Select(Function(row) row).FirstOrDefault()

        Debug.Assert(CD Is Nothing OrElse CD.Id = id)
        Return CD
    End Function
    Private Sub btnDeleteController_Click(sender As Object, e As EventArgs) Handles btnDeleteController.Click
        Dim ctlr As ATCController = bsControllers.Current
        If ctlr Is Nothing Then Return
        ' No and Cancel both leave the controller untouched.
        If MsgBox("This action will remove this controller from 
the database. The controller will no longer appear in 
lists for the airport. This action cannot be undone.",
                  MsgBoxStyle.YesNoCancel Or MsgBoxStyle.MsgBoxSetForeground, "Delete Controlling Facility?") <> MsgBoxResult.Yes Then
            Return
        End If
        Try
            Cursor = Cursors.WaitCursor
            ' Removing it from the airport and the context only marks it for deletion; the row
            ' goes at the next SaveChanges.
            Dim rc As Boolean = CType(bsCtlrAirports.Current, Airport).ATCControllers.Remove(ctlr)
            db.ATCControllers.Remove(ctlr)
            ' The selection moves off the deleted item, so CurrentChanged sees a controller other
            ' than mCurrentCtlr and calls SaveChanges, committing the delete straight away.
            bsControllers.RemoveCurrent()
            bsControllers.ResetBindings(False)
            If cbControllers.SelectedItem IsNot Nothing Then
                cbTypes.SelectedIndex = cbControllers.SelectedItem.Type
            End If
        Catch ex As Exception

        Finally
            Cursor = Cursors.Default
        End Try

    End Sub


    Private Sub btnAddController_Click(sender As Object, e As EventArgs) Handles btnAddController.Click
        If bsCtlrAirports.Current Is Nothing Then Return

        Try
            Dim ap As Airport = bsCtlrAirports.Current
            If ap Is Nothing Then Return
            Cursor = Cursors.WaitCursor
            ' A new controller takes the airport's position and name, with frequency 0 and type
            ' None.
            Dim newCtlr As New ATCController With {
            .Position = ap.Position,
            .Frequency = 0,
            .Name = ap.Name,
            .Type = ATCControllerType.None,
            .UserModified = True,
            .Airport = ap}
            ap.ATCControllers.Add(newCtlr)
            ' The bound list is the separate List built by LoadComboBox, so the new controller
            ' must be added there as well as to the airport to appear.
            Dim pos As Integer = bsControllers.Add(newCtlr)
            bsControllers.ResetBindings(False)
            ' Moving the position raises CurrentChanged, which may save pending changes, including
            ' the insert of this controller.
            bsControllers.Position = bsControllers.IndexOf(newCtlr)
            ' Index 0 is the first enum name; it matches None only if None is declared first.
            cbTypes.SelectedIndex = 0
            Cursor = Cursors.Default
        Catch ex As Exception
            Dim msg = ex.ToString
            Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.MsgBoxSetForeground, "Add Controller")
        End Try
    End Sub

    Private Sub frmEditFreq_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Return
        ' Reloading on every show means a caller can set CurrentAirportID and show the hidden form
        ' again to edit another airport.
        If CurrentAirportID <= 0 Then Return
        LoadAirport(CurrentAirportID)
        TopMost = True
    End Sub

    Private Sub LoadAirport(id As Integer)
        If id <= 0 Then Return
        ' An unknown id leaves Current as Nothing, so the identifier box keeps its old text.
        bsCtlrAirports.DataSource = GetAirport(id)
        bsCtlrAirports.ResetBindings(False)
        bsControllers.ResetBindings(False)
        If bsCtlrAirports.Current IsNot Nothing Then
            txtAptIdentifier.Text = bsCtlrAirports.Current.Name
        End If

        LoadComboBox(id)
    End Sub

    Private Sub LoadComboBox(id As Integer)
        ' Filters on CurrentAirportID rather than the id argument; a null Airport_Id becomes 0 and
        ' never matches a loaded airport. Sorting runs in memory after the first ToList.
        Dim CD = (From d In db.ATCControllers
        Where If(d.Airport_Id, 0) = CurrentAirportID).Select(Function(row) row).ToList.OrderBy(Function(r) r.ShortName).ToList
        bsControllers.DataSource = CD
        bsControllers.ResetBindings(False)
    End Sub

    Private Sub bsControllers_CurrentChanged(sender As Object, e As EventArgs) Handles bsControllers.CurrentChanged
        ' Edits to the previous controller are committed when the user moves to a different one.
        If mCurrentCtlr IsNot Nothing AndAlso Not mCurrentCtlr.Equals(bsControllers.Current) Then
            Cursor = Cursors.WaitCursor
            db.SaveChanges()
            Cursor = Cursors.Default
        End If
        ' Mono's BindingSource drops the designer's DataMember (ATCControllers) when DataSource is set
        ' after it, so until LoadComboBox binds the controllers the list holds the airport.
        mCurrentCtlr = TryCast(bsControllers.Current, ATCController)
    End Sub

    Public Property DlgResult As DialogResult
    Private mCurrentCtlr As ATCController

    ''' <summary>
    ''' Hiding keeps the context and any unsaved changes, which a later SaveChanges would still
    ''' commit.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

    Private Sub cbTypes_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbTypes.SelectionChangeCommitted
        If mCurrentCtlr Is Nothing Then Return
        ' The chosen index is stored straight into Type.
        mCurrentCtlr.Type = cbTypes.SelectedIndex

        bsControllers.ResetBindings(False)
    End Sub

    Private Sub txtAptIdentifier_KeyDown(sender As Object, e As KeyEventArgs) Handles txtAptIdentifier.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter looks up the typed identifier; when it has a BaseApt, that base airport's Id
            ' is the one edited.
            Dim lAirport As Airport = FlightData.GetAirport(txtAptIdentifier.Text, True, True)
            If lAirport IsNot Nothing Then
                lAirport.Init(True)
                gInfoObject = lAirport

                If lAirport.BaseApt IsNot Nothing Then
                    Me.CurrentAirportID = lAirport.BaseApt.Id
                Else
                    Me.CurrentAirportID = lAirport.Id
                End If

                LoadAirport(CurrentAirportID)
            End If
        End If
    End Sub

    Private Sub cbControllers_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbControllers.SelectionChangeCommitted

        cbTypes.SelectedIndex = cbControllers.SelectedItem.Type
    End Sub

    ''' <summary>
    ''' Saves and refreshes the airport's controllers but leaves the form open.
    ''' </summary>
    Private Sub btnSaveController_Click(sender As Object, e As EventArgs) Handles btnSaveController.Click
        DlgResult = DialogResult.OK
        Cursor = Cursors.WaitCursor
        Dim ap = CType(bsCtlrAirports.Current, Airport)
        bsControllers.EndEdit()
        bsCtlrAirports.EndEdit()
        db.SaveChanges()
        ap.RefreshControllers()
        Cursor = Cursors.Default
    End Sub

    Private Sub btnSaveClose_Click(sender As Object, e As EventArgs) Handles btnSaveClose.Click
        Try
            DlgResult = DialogResult.OK
            Cursor = Cursors.WaitCursor
            Dim ap = CType(bsCtlrAirports.Current, Airport)
            bsControllers.EndEdit()
            bsCtlrAirports.EndEdit()
            ' On an exception the form stays open and shows the message, so the user can retry.
            Dim rsc = db.SaveChanges()
            ap.RefreshControllers()
            Cursor = Cursors.Default
            Me.Hide()
        Catch ex As Exception
            Dim ss As String = ex.ToString
            Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.MsgBoxSetForeground, "Save Changes")
        End Try
    End Sub
End Class
