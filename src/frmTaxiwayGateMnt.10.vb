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

    Dim GateBeingMoved As Gate
    Dim bsGateAirlinesCurrentGate As Gate
    Private rbImportFromSelectedText As String
    Private ImportFromSim As String
    Private FirstTimeThru As Boolean

    ''' <summary>
    ''' Before the checkboxes are redrawn, the airline codes of the gate shown until now are stored
    ''' back to that gate. The stored gate is then replaced, so this order keeps edits from being
    ''' lost.
    ''' </summary>
    Private Sub bsGates_PositionChanged(sender As Object, e As EventArgs) Handles bsGates.PositionChanged
        Dim CurrentGate As Gate

        If bsGates.Current IsNot Nothing Then
            If bsGateAirlinesCurrentGate IsNot Nothing Then
                ' Codes are stored only when the position really moves to another gate. A repeated
                ' event for the same gate leaves them as they are.
                If Not bsGateAirlinesCurrentGate.Equals(bsGates.Current) Then
                    'So if bsGateAirlinesCurrentGate <> bsgates.current then, we need to store the airline codes
                    'back to the gate
                    bsGateAirlinesCurrentGate.StoreAirlineCodes()

                End If
            End If
            ' This is set only after the old gate has been stored. It then names the gate whose
            ' airlines the checked list is showing.
            bsGateAirlinesCurrentGate = CType(bsGates.Current, Gate)

            'Now change the gate airlines
            CurrentGate = CType(bsGateAirlinesCurrentGate, Gate)

            'First uncheck all the airlines
            For Each i In chklbGateAirlines.CheckedIndices
                chklbGateAirlines.SetItemChecked(i, False)

            Next

            'Check those associated with the current gate...if not display 
            'airlines only is checked the gate will always have airline codes
            For Each tmpAirline In CurrentGate.AssignedAirlines

                ' IndexOf matches by Equals on the list items. An assigned airline not present in
                ' the list gives -1 and is left unchecked.
                Dim myindex As Integer = chklbGateAirlines.Items.IndexOf(tmpAirline)
                If myindex > -1 Then
                    chklbGateAirlines.SetItemChecked(myindex, True)


                End If
            Next


            If FirstTimeThru Then
                'Set current value of gate position to the gate being moved, unless this 
                'is the current value...is.

                If GateBeingMoved IsNot Nothing Then


                    ' Nothing is done when the gate being moved is already the current gate.
                    If GateBeingMoved.Equals(bsGateAirlinesCurrentGate) Then
                    Else
                        UpdateMiniMap(GateBeingMoved)

                        'Now set current value of the gate being moved to the 
                        'current gate
                        Dim newMarker = SetMyGMarker(bsGateAirlinesCurrentGate)
                    End If
                End If

            End If
        End If

    End Sub

    Private Sub chklbGateAirlines_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chklbGateAirlines.SelectedIndexChanged
        Dim SelectedAirline As Object

        If bsGates.Current IsNot Nothing Then
            SelectedAirline = chklbGateAirlines.Items(chklbGateAirlines.SelectedIndex)
            ' Whether the airline is added or removed depends on its checked state when the
            ' selection changes.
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
                    ' Removal goes by ICAO_Code, while adding passes the Airline object itself.
                    CType(bsGates.Current, Gate).RemoveAirlineCode(CType(SelectedAirline, Airline).ICAO_Code)
                End If
            End If
            ' The bindings are reset and then sorted again, so the gate's airlines are listed by
            ' Display_Order and then ICAO_Code. CountFailingPoints is rerun after every change.
            bsGateAirlines.ResetBindings(False)
            bsGateAirlines.Sort = "Display_Order, ICAO_Code"
            CountFailingPoints()

        End If

    End Sub

    Private Sub rbImportFromP3D_Click(sender As Object, e As EventArgs)
        rbImportFromSelectedText = CType(sender, RadioButton).Text

    End Sub

    Private Sub rbImportFromP3D_Click_1(sender As Object, e As EventArgs)
        rbImportFromSelectedText = "Microsoft Flight Simulator X - Terrain data import free"

    End Sub

    ''' <summary>
    ''' Every row bsAirlines currently yields is marked, not only highlighted rows. The cast
    ''' requires bsAirlines to be bound to a BindingListView of Airline, whose items are ObjectView
    ''' wrappers.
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
        If dlgFolders.ShowDialog() = Windows.Forms.DialogResult.OK Then
            dlgFolders.ShowNewFolderButton = True
            txtXPlaneRootFolder.Text = dlgFolders.SelectedPath
            ' The global and the stored app setting are updated together, so the chosen folder is
            ' kept beyond this form.
            modP2ADataGlobal.gXPlaneRootFolder = txtXPlaneRootFolder.Text
            modP2ADataGlobal.gAppDataMgr.SetValue(IAppDataMgr.KeyValues.gXPlaneRootFolder, modP2ADataGlobal.gXPlaneRootFolder, True)

        End If
    End Sub

    Private Sub btnP3DRootFolder_Click(sender As Object, e As EventArgs) Handles btnP3DRootFolder.Click
        If dlgFolders.ShowDialog() = Windows.Forms.DialogResult.OK Then
            dlgFolders.ShowNewFolderButton = True
            txtP3DRootFolder.Text = dlgFolders.SelectedPath
            modP2ADataGlobal.gP3DRootFolder = txtP3DRootFolder.Text
            modP2ADataGlobal.gAppDataMgr.SetValue(IAppDataMgr.KeyValues.gP3DRootFolder, modP2ADataGlobal.gP3DRootFolder, True)

        End If
    End Sub

    Private Sub btnMSFSRootFolder_Click(sender As Object, e As EventArgs) Handles btnMSFSRootFolder.Click
        If dlgFolders.ShowDialog() = Windows.Forms.DialogResult.OK Then
            dlgFolders.ShowNewFolderButton = True
            txtMSFSImportFolder.Text = dlgFolders.SelectedPath
            modP2ADataGlobal.gMSFSRootFolder = txtMSFSImportFolder.Text
            modP2ADataGlobal.gAppDataMgr.SetValue(IAppDataMgr.KeyValues.gMSFSRootFolder, modP2ADataGlobal.gMSFSRootFolder, True)

        End If
    End Sub
    Private Sub btnFSXRootWxFolder_Click(sender As Object, e As EventArgs) Handles btnFSXRootWxFolder.Click
        If dlgFolders.ShowDialog() = Windows.Forms.DialogResult.OK Then
            dlgFolders.ShowNewFolderButton = True
            txtFSXRootFolder.Text = dlgFolders.SelectedPath
            modP2ADataGlobal.gFSXRootFolder = txtFSXRootFolder.Text
            modP2ADataGlobal.gAppDataMgr.SetValue(IAppDataMgr.KeyValues.gFSXRootFolder, modP2ADataGlobal.gFSXRootFolder, True)

        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck. Only the button becoming checked records its
    ''' simulator.
    ''' </summary>
    Private Sub rdoImportFromP3D_CheckedChanged(sender As Object, e As EventArgs) Handles rbImportFromP3D.CheckedChanged
        If rbImportFromP3D.Checked Then
            ImportFromSim = Data.SIM_P3DV4

            modP2ADataGlobal.gAppDataMgr.SetValue(IAppDataMgr.KeyValues.Sim_To_Import_From, ImportFromSim, True)
            btnImportGatesAllAirports.Visible = True
            btnImportTaxiwaysFromAllAirports.Visible = True
        End If
    End Sub

    Private Sub rdoImportFromMSFS_CheckedChanged(sender As Object, e As EventArgs) Handles rbImportFromMSFS.CheckedChanged
        If rbImportFromMSFS.Checked Then

            ImportFromSim = Data.SIM_MSFS2020

            modP2ADataGlobal.gAppDataMgr.SetValue(IAppDataMgr.KeyValues.Sim_To_Import_From, ImportFromSim, True)
            btnImportGatesAllAirports.Visible = True
            btnImportTaxiwaysFromAllAirports.Visible = True
        End If
    End Sub

    Private Sub rdoImportFromFSX_CheckedChanged(sender As Object, e As EventArgs) Handles rbImportFromFSX.CheckedChanged
        If rbImportFromFSX.Checked Then

            ImportFromSim = Data.SIM_FSX

            modP2ADataGlobal.gAppDataMgr.SetValue(IAppDataMgr.KeyValues.Sim_To_Import_From, ImportFromSim, True)
            btnImportGatesAllAirports.Visible = True
            btnImportTaxiwaysFromAllAirports.Visible = True
        End If
    End Sub

    Private Sub rdoImportFromXPlane_CheckedChanged(sender As Object, e As EventArgs) Handles rbImportFromXPlane.CheckedChanged
        If rbImportFromXPlane.Checked Then

            ImportFromSim = Data.SIM_XPLANE10
            modP2ADataGlobal.gAppDataMgr.SetValue(IAppDataMgr.KeyValues.Sim_To_Import_From, ImportFromSim, True)
            ' For X-Plane the all-airports import buttons are hidden. Every other simulator choice
            ' shows them again.
            btnImportGatesAllAirports.Visible = False
            btnImportTaxiwaysFromAllAirports.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' This is True only for closed Nullable(Of T). For example, Integer? gives True, while Integer
    ''' and List(Of Integer) give False.
    ''' </summary>
    Private Function IsNullableType(ByVal myType As Type) As Boolean
        If myType.IsGenericType Then
            Return myType.GetGenericTypeDefinition() Is GetType(Nullable(Of))
        End If
        Return False
    End Function

    ''' <summary>
    ''' Rows are written as (TaxiPaths_Id, TaxiPoints_Id) pairs. The mapping is by ordinal, so the
    ''' destination table must have the path column first and the point column second. The column
    ''' name arguments only name the DataTable columns. Errors are traced and not rethrown, so the
    ''' caller cannot tell that the insert failed.
    ''' </summary>
    Public Sub BulkInsertManyToManyTable(ByVal Connection As String, ByVal tableName As String, ByVal FirstColName As String, ByVal SecondColName As String, ByVal list As List(Of TaxiPathTaxiPoint))

        Try

            ' With KeepIdentity, the supplied values go into identity columns instead of values
            ' generated by the server.
            Using bulkCopy As New SqlBulkCopy(Connection, SqlBulkCopyOptions.KeepIdentity)

                ' All rows go in one batch. An empty list gives 0, which SqlBulkCopy also treats
                ' as a single batch.
                bulkCopy.BatchSize = list.Count

                bulkCopy.DestinationTableName = tableName

                Dim table As New DataTable

                ' Setup Column Mapping. 
                ' SPECIAL NOTE: We should not map identity column if it is there.
                bulkCopy.ColumnMappings.Add(0, 0)
                bulkCopy.ColumnMappings.Add(1, 1)


                Dim P2AID As DataColumn = table.Columns.Add(FirstColName, GetType(Integer))

                Dim ICAOCodeColumn As DataColumn = table.Columns.Add(SecondColName, GetType(Integer))


                ' One array is reused for every row. Rows.Add copies its values into the new
                ' DataRow.
                Dim row(1) As Object

                ' An easy way to load the above DataRow variable (row) using Class object
                For Each X In list

                    row(0) = X.TaxiPaths_Id
                    row(1) = X.TaxiPoints_Id

                    Dim NewRow As DataRow = table.Rows.Add(row)


                Next

                bulkCopy.WriteToServer(table)

            End Using

        Catch ex As Exception
            Trace.WriteLine("BulkInsertMany2Many Error: " + ex.ToString)
        End Try


    End Sub


    ''' <summary>
    ''' Properties of T become columns mapped by name. The DataTable column name, the property name
    ''' and the destination column must match. The mapping names are case-sensitive. Any exception
    ''' is only traced.
    ''' </summary>
    Public Sub BulkInsert(Of T)(ByVal connection As String, ByVal tableName As String, ByVal list As IList(Of T))

        Try

            Using bulkCopy As New SqlBulkCopy(connection, SqlBulkCopyOptions.KeepIdentity)

                bulkCopy.BatchSize = list.Count

                bulkCopy.DestinationTableName = tableName

                Dim table As New DataTable

                Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(GetType(T))



                Dim DataColsToUse As New List(Of PropertyDescriptor)
                Dim NestedDataCols As New List(Of PropertyDescriptor)


                For Each prop As PropertyDescriptor In props

                    ' This is the first attribute of any kind. Because every item passes the
                    ' TypeOf test, a property reporting any attribute at all is skipped.
                    Dim Attrib2 = prop.Attributes.Cast(Of Object).
Select(Function(a) CType(a, Attribute)).Where(Function(a) TypeOf a Is Attribute).
Select(Function(a) CType(a, Attribute)).FirstOrDefault


                    If Not prop.IsReadOnly Then

                        'value can be written, e.g. readonly doesn't have any setter
                        'this property is not int the enum 
                        'now we have to add this prop into the colens and rows
                        If prop.PropertyType.IsPublic AndAlso Attrib2 Is Nothing Then

                            'Need to check that public values don't return an object value from the object

                            If prop.PropertyType.Namespace.Equals("System") Then

                                bulkCopy.ColumnMappings.Add(prop.Name, prop.Name)

                                Dim ppp As Type

                                ' A DataColumn cannot have a Nullable type, so an underlying type
                                ' is needed. Every Nullable full name contains "Nullable", so
                                ' nullable properties always get an Integer column. For example,
                                ' Double? gives Integer.
                                If IsNullableType(prop.PropertyType) Then

                                    If prop.PropertyType.FullName.Contains("Nullable") = True Then
                                        ppp = GetType(Integer)
                                    Else
                                        ppp = Nullable.GetUnderlyingType(prop.PropertyType)
                                    End If

                                ElseIf prop.PropertyType.FullName.Contains("Nullable") = True Then
                                    ppp = GetType(Integer)
                                Else
                                    ppp = prop.PropertyType
                                End If

                                Dim tabcoll As DataColumn = table.Columns.Add(prop.Name, ppp)

                                DataColsToUse.Add(prop)


                            Else

                                ' Generic types and ICollection`1 navigation collections are
                                ' skipped.
                                If (prop.PropertyType.IsGenericType = False) AndAlso
                                            (Not (prop.PropertyType.Name = "ICollection`1")) Then

                                    'Not calling a collection

                                    If (prop.PropertyType.Namespace.Equals("System.Data.Entity.DynamicProxies") = False) Then

                                        'Not referring to a proxy type class



                                        If (prop.PropertyType.Namespace.Contains("P2A2021") = False) Then
                                            'Not referring to the current namespace....

                                            Dim ForeignKeyColName As String = prop.Name & "_Id"
                                            ' A related object is mapped to a "<Name>_Id" column
                                            ' only when this query returns at least one row for
                                            ' tableName and that column name.
                                            Dim tabCol = FlightData.DB_Base.Database.SqlQuery(Of DataColumn)("select " + " MC.NAME As ColumnName
from [INFORMATION_SCHEMA].[COLUMNS] As IC
Left Outer Join SYS.COLUMNS As SC ON IC.TABLE_NAME = SC.[OBJECT_ID]

INNER JOIN SYS.COMPUTED_COLUMNS MC ON SC.[OBJECT_ID] = MC.[OBJECT_ID]
	LEFT JOIN SYS.CHECK_CONSTRAINTS CC ON IC.CONSTRAINT_SCHEMA = CC.CONSTRAINT_SCHEMA AND CC.PARENT_OBJECT_ID = MC.[OBJECT_ID]
WHERE(OBJECTPROPERTY(SC.[OBJECT_ID], 'IsView') = 0 AND SC.is_computed = 0) AND IC.TABLE_NAME = @TableName AND MC.NAME = @ForeignKeyColName",
                                                                                                    New SqlParameter("@TableName", tableName),
                                                                                                    New SqlParameter("@ForeignKeyColName", ForeignKeyColName))


                                            If tabCol.Count > 0 Then

                                                If table.Columns.Contains(prop.Name & "_Id") = False Then
                                                    'May be duplicate columns where we have the foreign key column as a scalar property in the object
                                                    'but also a sub-object as well....
                                                    Dim qqq As SqlBulkCopyColumnMapping = bulkCopy.ColumnMappings.Add(prop.Name & "_Id", prop.Name & "_Id")


                                                    Dim tabcoll As DataColumn = table.Columns.Add(prop.Name & "_Id", GetType(Integer))


                                                    ' The navigation property itself is kept, and its Id
                                                    ' is read when the rows are filled. Each Columns.Add
                                                    ' is paired with a DataColsToUse.Add in the same
                                                    ' order, so list index and column ordinal stay
                                                    ' equal.
                                                    DataColsToUse.Add(prop)
                                                End If
                                            End If

                                        End If


                                    End If

                                End If

                            End If

                        End If

                    End If

                Next






                ' The row has one slot per used property. When no property qualifies, the array is
                ' empty.
                Dim row(DataColsToUse.Count() - 1) As Object


                ' An easy way to load the above DataRow variable (row) using Class object
                For Each X In list

                    For ctr As Integer = 0 To row.Length - 1

                        'Now need to create an object variable

                        If DataColsToUse(ctr).PropertyType.Namespace.Equals("System") Then
                            row(ctr) = DataColsToUse(ctr).GetValue(X)

                        Else

                            Dim QQQ As Object = DataColsToUse(ctr).GetValue(X)


                            If QQQ Is Nothing Then
                                row(ctr) = Nothing
                            Else
                                ' This is a late-bound call. The related object must expose a
                                ' member named Id at run time. Otherwise the exception ends the
                                ' whole insert through the outer Catch.
                                row(ctr) = QQQ.Id
                            End If

                        End If

                    Next

                    Dim NewRow As DataRow = table.Rows.Add(row)


                Next

                ' All rows are sent in the single batch set above.
                bulkCopy.WriteToServer(table)

            End Using

        Catch ex As Exception
            Trace.WriteLine("BulkInsert Error: " + ex.ToString)
        End Try

    End Sub

End Class
