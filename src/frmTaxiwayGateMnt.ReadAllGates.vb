' Imports a semicolon-delimited gate list from AllGates.txt on a background worker and replaces
' the whole Gates table with it. DoWork parses each line into Gate objects and looks up the
' airport whenever the first field changes. For airports marked as user modified it carries their
' stored gates over instead of the file's, unless taxiways are being cleared. The collected gates
' are written by resetting the table's identity, deleting all rows and passing the list to
' BulkInsertWithAutoIncrementId, which turns Gate properties into a DataTable for SqlBulkCopy.
' Progress flows through ReportProgress to the ProgressChanged handler, which reads the shared
' GateProcessed field.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Data.SqlClient
Imports System.IO

Partial Public Class frmTaxiwayGateMnt
    Inherits Form

    ''' <summary>
    ''' When True, every airport's gates come from the file, even for user-modified airports, and
    ''' user-modified airports are not preloaded.
    ''' </summary>
    Private gClearTaxiways As Boolean
    ''' <summary>
    ''' When True, each airport whose gates are imported from the file has UserModified set to False
    ''' on its in-memory object.
    ''' </summary>
    Private gClearGates As Boolean
    Friend gDataModel As P2ADataModelContainer

    Private gTaxiwaysContentFile As String
    ''' <summary>
    ''' Written on the worker thread and read by the progress handler; holds the last reported line
    ''' number, then the number of gates to save.
    ''' </summary>
    Private GateProcessed As Integer
    Private GateTotal As Integer

    ''' <summary>
    ''' Copies every item of list into tableName with one SqlBulkCopy and leaves out Id so the
    ''' server assigns identity values. Only writable properties of public type without
    ''' ScaffoldColumnAttribute are used. System types, including Nullable, become columns of their
    ''' underlying type. Other non-generic properties become an Integer column named Name_Id, filled
    ''' with the referenced object's Id, but only when that column exists in the table.
    ''' </summary>
    Public Sub BulkInsertWithAutoIncrementId(Of T)(connection As String, tableName As String, list As IList(Of T))
        Try
            Using bulkCopy = New SqlBulkCopy(connection)

                ' The whole list goes to the server as a single batch.
                bulkCopy.BatchSize = list.Count
                bulkCopy.DestinationTableName = tableName

                Dim table = New DataTable()
                Dim props = TypeDescriptor.GetProperties(GetType(T))

                Dim propertyDescList As List(Of PropertyDescriptor) = New List(Of PropertyDescriptor)
                Dim userProperty As List(Of PropertyDescriptor) = New List(Of PropertyDescriptor)
                For Each prop As PropertyDescriptor In props
                    ' A property carrying ScaffoldColumnAttribute is excluded whatever the
                    ' attribute's value.
                    Dim foundAttribute = prop.Attributes.Cast(Of Object).Select(Function(attr) TryCast(attr, Attribute)).Where(Function(attr) TypeOf attr Is ScaffoldColumnAttribute).Select(Function(attr) attr).FirstOrDefault()

                    If Not prop.IsReadOnly Then
                        If prop.PropertyType.IsPublic = True AndAlso foundAttribute Is Nothing Then
                            If prop.PropertyType.Namespace.Equals("System") AndAlso prop.Name <> "Id" Then
                                bulkCopy.ColumnMappings.Add(prop.Name, prop.Name)
                                Dim columnType As Type
                                If IsNullableType(prop.PropertyType) = True Then
                                    columnType = System.Nullable.GetUnderlyingType(prop.PropertyType)
                                Else
                                    columnType = prop.PropertyType
                                End If

                                ' Columns are added in the same order as propertyDescList, so
                                ' values(i) in the row loop lands in column i.
                                Dim newColumn = table.Columns.Add(prop.Name, columnType)

                                propertyDescList.Add(prop)

                            Else
                                If prop.PropertyType.IsGenericType = False Then
                                    If prop.PropertyType.Name <> "Type" Then
                                        Dim tblPropColName = prop.Name & "_Id"

                                        ' A reference property is copied only if the destination
                                        ' table has the matching foreign key column; for example,
                                        ' a property Airport maps to Airport_Id only when that
                                        ' column exists.
                                        If FlightData.DB_Base.Database.SqlQuery(Of String)("SELECT TOP 1 COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @table AND COLUMN_NAME = @column", New SqlParameter("table", CObj(tableName)), New SqlParameter("column", CObj(tblPropColName))).Count > 0 Then
                                            ' Skips the column when a scalar property of the same
                                            ' name, such as an Airport_Id integer, has already
                                            ' created it, which also keeps the reference property
                                            ' out of propertyDescList.
                                            If table.Columns.Contains(prop.Name & "_Id") = False Then
                                                Dim tblPropIds = bulkCopy.ColumnMappings.Add(prop.Name & "_Id", prop.Name & "_Id")
                                                Dim newColumn = table.Columns.Add(prop.Name & "_Id", GetType(Integer))
                                                propertyDescList.Add(prop)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

                ' One buffer is reused for every row; Rows.Add copies the values into a new
                ' DataRow, so later overwrites leave earlier rows unchanged.
                Dim values As Object() = New Object(propertyDescList.Count() - 1) {}

                For Each item As T In list
                    For i = 0 To values.Length() - 1
                        If propertyDescList(i).PropertyType.Namespace.Equals("System") Then
                            values(i) = propertyDescList(i).GetValue(item)
                        Else
                            Dim val = propertyDescList(i).GetValue(item)
                            If val IsNot Nothing Then
                                ' Late-bound read of the referenced object's Id; a Nothing
                                ' reference leaves the foreign key column empty.
                                values(i) = val.Id
                            Else
                                values(i) = Nothing
                            End If

                        End If
                    Next
                    table.Rows.Add(values)
                Next

                ' Mappings are by column name, so the DataTable's column order need not match the
                ' table's.
                bulkCopy.WriteToServer(table)
            End Using
        Catch ex As Exception
            ' Failures are traced and passed on to the caller.
            Trace.WriteLine("Exception bulk insert table - " & ex.ToString)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Builds the full set of gates in memory before touching the database, so a parse error here
    ''' ends the import with the Gates table unchanged.
    ''' </summary>
    Private Sub bkgwkrReadAllGates_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bkgwkrReadAllGates.DoWork
        gTaxiMntImportInProgress = True

        Dim jsonPackagesFile = gTaxiwaysContentFile & "\AllGates.txt"
        Dim bkgWorker = CType(sender, BackgroundWorker)
        If File.Exists(jsonPackagesFile) = True Then
            bkgWorker.ReportProgress(0)

            GateProcessed = 0

            Dim newGates As New List(Of Gate)

            Dim processedAirports As New List(Of String)
            Dim Airports As New List(Of Airport)
            Dim lastAirportIcao As String

            If gClearTaxiways = False Then

                ' Preloads user-modified airports with their gates so those gates can be carried
                ' into the new set.
                Airports = (From apt In mBaseDb.Airports.Include("Gates") Where apt.UserModified = True Select apt).ToList
            End If

            GateTotal = File.ReadAllLines(jsonPackagesFile).Count
            ' Progress step in lines for about one percent. For example, 2500 lines give 25, so
            ' every 25th line reports LineNumber / 25. With 40 lines, CInt(0.4) = 0 and the step
            ' becomes 40.
            Dim reportProgInc = CInt(GateTotal / 100)
            If reportProgInc = 0 Then
                reportProgInc = GateTotal
            End If
            ' Fields used: 0 airport ICAO, 1 and 2 gate name parts, 3 latitude, 4 longitude, 7
            ' parking type, 8 onward airline ICAO codes.
            Dim MyReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(jsonPackagesFile)
            MyReader.TextFieldType = FileIO.FieldType.Delimited
            MyReader.Delimiters = {";"}

            lastAirportIcao = ""

            Dim currApt As Airport = Nothing
            While MyReader.EndOfData = False
                Dim line = MyReader.ReadFields()
                ' Consecutive lines of one airport share a single lookup; an unknown code gives
                ' Nothing and its lines are skipped.
                If lastAirportIcao <> line(0) Then
                    lastAirportIcao = line(0)
                    currApt = FlightData.GetAirport(line(0))
                End If
                If MyReader.LineNumber Mod reportProgInc = 0 Then
                    GateProcessed = CInt(MyReader.LineNumber)
                    bkgWorker.ReportProgress(CInt(MyReader.LineNumber / reportProgInc))
                End If
                If currApt IsNot Nothing Then
                    ' Gates come from the file when the airport has no user changes or taxiways
                    ' are being cleared; otherwise the airport's stored gates are kept.
                    If currApt.UserModified Is Nothing OrElse Not currApt.UserModified OrElse gClearTaxiways = True Then
                        If gClearGates = True Then currApt.UserModified = False

                        ' Integer.Parse throws on a non-numeric type field, which ends the whole
                        ' import.
                        Dim newGate = New Gate With {.Airport_Id = currApt.Id, .GateName = line(1) & line(2), .Type = CType(Integer.Parse(line(7)), ParkingAreaType)}

                        Dim gateLat As Double
                        ' A coordinate that fails to parse stays 0; both values are narrowed to
                        ' Single for GeoPoint.
                        Dim gateLatOk = Double.TryParse(line(3), gateLat)
                        Dim gateLon As Double
                        Dim gateLonOk = Double.TryParse(line(4), gateLon)
                        newGate.Position = New GeoPoint(CSng(gateLat), CSng(gateLon))

                        If line.Count > 8 Then
                            For airlIdx As Integer = 8 To line.Count - 1
                                ' Codes are read up to the first empty field; a trimmed code with
                                ' no match in Airlines is dropped.
                                If String.IsNullOrEmpty(line(airlIdx)) = True Then Exit For
                                Dim foundAirline = Airlines.ToList.Find(Function(al) al.ICAO_Code = Trim(line(airlIdx)))
                                If foundAirline IsNot Nothing Then
                                    newGate.AssignedAirlines.Add(foundAirline)
                                End If
                            Next
                            If newGate.AssignedAirlines.Count > 0 Then newGate.StoreAirlineCodes()
                        End If

                        newGates.Add(newGate)

                    Else

                        ' Each user-modified airport is handled once, on its first line; its later
                        ' lines are ignored.
                        If processedAirports.Contains(currApt.ICAO_Code) = False Then
                            processedAirports.Add(currApt.ICAO_Code)
                            Dim gateApt = (From apt In Airports Where apt.ICAO_Code = currApt.ICAO_Code Select apt).FirstOrDefault
                            If gateApt IsNot Nothing Then
                                For Each existingGate In gateApt.Gates
                                    ' Copies get Id 0 and are inserted as new rows after the
                                    ' delete. A user-modified airport with no lines in the file
                                    ' keeps none of its gates.
                                    Dim newGate = New Gate With {.Airport_Id = currApt.Id, .Name = existingGate.Name, .Position = existingGate.Position, .Type = existingGate.Type, .Id = 0}
                                    newGates.Add(newGate)
                                Next
                            End If
                        End If
                    End If

                End If

            End While

            ' Lists the ICAO codes of the airports whose stored gates were carried over.
            Trace.WriteLine("Airports without user changes:")
            For Each procAptIcao In processedAirports
                Trace.WriteLine(procAptIcao)
            Next

            GateProcessed = newGates.Count
            bkgWorker.ReportProgress(95)
            Try
                If mBaseDb.Database.Connection.State <> ConnectionState.Open Then mBaseDb.Database.Connection.Open()

                ' With the identity reseeded to 0, the reinserted gates are numbered again from
                ' the start.
                Dim rowsAffected = mBaseDb.Database.ExecuteSqlCommand("DBCC CHECKIDENT ('Gates', RESEED, 0)")

                mBaseDb.Database.ExecuteSqlCommand("DELETE FROM Gates")
                Dim connectionString = mBaseDb.Database.Connection.ConnectionString

                ' SqlBulkCopy opens its own connection from this string to the same database.
                BulkInsertWithAutoIncrementId(connectionString, "Gates", newGates)

                GateProcessed = newGates.Count
                bkgWorker.ReportProgress(100)
            Catch ex As Exception
                ' Errors are traced, shown to the user and passed on to the worker's completion.
                Trace.WriteLine("Exception saving GateProcessed - " & ex.ToString)
                MsgBox(ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Gate Import")
                Throw
            End Try

        Else
            bkgWorker.ReportProgress(0)
            gTaxiMntImportInProgress = False
            ' With no file, the Gates table is left untouched.
            MsgBox("No packages found", MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Legacy import")
        End If

    End Sub

    ''' <summary>
    ''' GateProcessed is read from the shared field rather than passed in the event arguments.
    ''' </summary>
    Private Sub bkgwkrReadAllGates_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bkgwkrReadAllGates.ProgressChanged
        SetText("ImportB % :" & CStr(e.ProgressPercentage), lblGatesPercentDone)
        SetText("ImportB Records processed :" & CStr(GateProcessed), lblGatesProcessed)
    End Sub

End Class
