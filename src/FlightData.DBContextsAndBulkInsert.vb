' Creates shared Entity Framework contexts for the base and dyno databases on first use, rebuilds
' airspace-to-controller links, bulk-loads lists of entities into SQL Server tables, and reads the
' AIRAC cycle from a JSON file beside the executable. GetControllers loads controllers through its
' own context, saves a new controller through DB_Base for each one, deletes the old rows with raw
' SQL and then passes the collected lists to BulkInsert. BulkInsert reflects over the item type to
' build a DataTable whose columns are either simple System values or a navigation property's "_Id"
' key.
Imports P2A2021
Imports System.ComponentModel.DataAnnotations
Imports System.ServiceModel
Imports System.IO
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Management
Imports Dynoap2aService
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Server
Imports System.Data.Entity.Core.Metadata
Imports System.Data.Entity.Core.Metadata.Edm
Imports System.Data.Entity.Infrastructure
Imports System.Runtime.CompilerServices
Imports GMap.NET


Partial Public Class FlightData


    Public Shared Event InitProgressChanged As InitProgressChangedEventHandler
    Public Shared InitProgress As Integer


    Private Shared _DB_Base As P2ADataModelContainer
    ''' <summary>
    ''' Computed once when the class is initialised and computed again when DB_Base first builds its
    ''' context.
    ''' </summary>
    Public Shared BaseDB_ConnectionString As String = CreateLocalDBConnectionString(BaseDBFileName, DataModelName)

    ''' <summary>
    ''' If building the context fails, a message box is shown and Nothing is returned; because the
    ''' field stays Nothing, the next access tries again.
    ''' </summary>
    Public Shared ReadOnly Property DB_Base As P2ADataModelContainer
        Get
            If _DB_Base Is Nothing Then
                Try
                    'Base_DBserver connection
                    Trace.WriteLine("Creating Base DB Connection...")
                    BaseDB_ConnectionString = CreateLocalDBConnectionString(BaseDBFileName, DataModelName)
                    _DB_Base = New P2ADataModelContainer(BaseDB_ConnectionString)
                    ' With this off, edits to already-loaded entities are not noticed by
                    ' SaveChanges unless change detection is run; entities passed to Add are still
                    ' tracked as added.
                    _DB_Base.Configuration.AutoDetectChangesEnabled = False
                    _DB_Base.Database.CommandTimeout = 30

                Catch ex As Exception
                    MsgBox("Error creating BASE Database Connection:" & vbCrLf & ex.ToString, MsgBoxStyle.MsgBoxSetForeground, "Base Database Error")
                End Try
                Trace.WriteLine("Base DB Connection Created")
            End If
            Return _DB_Base
        End Get
    End Property

    Public Shared DynoDB_Connectionstring As String = CreateLocalDBConnectionString(DynoDBFileName, DataModelName)
    Private Shared _db_dyno As P2ADataModelContainer

    ''' <summary>
    ''' Works like DB_Base, but leaves change detection on and traces whether the context was
    ''' created.
    ''' </summary>
    Public Shared ReadOnly Property DB_Dyno As P2ADataModelContainer
        Get
            If _db_dyno Is Nothing Then
                Try
                    Trace.WriteLine("Creating Dyno DB Connection...")
                    DynoDB_Connectionstring = CreateLocalDBConnectionString(DynoDBFileName, DataModelName)
                    _db_dyno = New P2ADataModelContainer(DynoDB_Connectionstring)
                    _db_dyno.Database.CommandTimeout = 30

                Catch ex As Exception
                    MsgBox("Error creating Dyno Database Connection:" & vbCrLf & ex.ToString, MsgBoxStyle.MsgBoxSetForeground, "Dyno Database Error")
                End Try
                If _db_dyno IsNot Nothing Then
                    Trace.WriteLine("Dyno DB Connected.")
                Else
                    Trace.WriteLine("Dyno DB Not Connected.")
                End If
            End If

            Return _db_dyno
        End Get

    End Property

    Private Shared bAirportsLoaded As Boolean
    Private Shared bATCControllersLoaded As Boolean
    Private Shared _Airspaces As List(Of Airspace)
    Private Shared bAirspacesloaded As Boolean
    Private Shared _SingleValues As List(Of Single)
    ''' <summary>
    ''' These lists start empty rather than Nothing, unlike _Airspaces and _SingleValues.
    ''' </summary>
    Private Shared _AirwaySegments As New List(Of AirwaySegment)
    Private Shared _VORs As New List(Of VOR)
    Private Shared _NDBs As New List(Of NDB)
    Private Shared _NavFixes As New List(Of NavFix)
    Private Shared _ILSSums As New List(Of ILSSum)

    Private Shared Sub GetControllers()
        'use old airspaces to find controllers and delete airspaces with same name but new datacycle' 
        Dim Airspaces As New List(Of Airspace)
        Dim BoundaryPoints As New List(Of BoundaryPoint)
        Dim AirspaceATCControllers As New List(Of AirspaceATCController)

        ' Controllers are read through a separate context, so the loaded airspaces and boundary
        ' points are not tracked by DB_Base, and the per-controller SaveChanges below writes only
        ' the new controllers.
        Dim dbcontext As New P2ADataModelContainer(CreateLocalDBConnectionString(BaseDBFileName, DataModelName))
        ' Allows two minutes for the query below, which pulls controllers together with their
        ' airspaces and boundary points.
        dbcontext.Database.CommandTimeout = 120
        ' The Count filter ensures that Airspaces(0) exists for every controller in the loop.
        Dim _ATCC = (From atcc In dbcontext.ATCControllers.Include("Airspaces").Include("BoundaryPoints")
                     Where atcc.Airspaces.Count > 0
                     Select atcc).ToList

        Dim sqlstring = "delete from AirspaceATCController"
        DB_Base.Database.ExecuteSqlCommand(sqlstring)

        For Each controller In _ATCC
            'create a new controller for each airspace and save it. The Id is needed to save AirspaceATCController linking the airspace with the ATC Controller
            Dim NewController As New ATCController With {.Frequency = controller.Frequency, .Type = ATCControllerType.Center, .Name = controller.Name, .UserModified = True, .Position = controller.Airspaces(0).CenterPoint}
            Dim tmp = DB_Base.ATCControllers.Add(NewController)
            ' Saving inside the loop assigns NewController.Id from the database, at the cost of
            ' one round trip per controller.
            Dim saved = DB_Base.SaveChanges
            ' Only the first airspace of each controller is linked and re-inserted.
            Dim Airspace = controller.Airspaces(0)
            Dim AirspaceATCC = New AirspaceATCController With {.Airspace_Id = Airspace.Id, .ATCController_Id = NewController.Id}
            AirspaceATCControllers.Add(AirspaceATCC)
            Airspaces.Add(Airspace)
            BoundaryPoints.AddRange(Airspace.BoundaryPoints)

        Next

        ' Removes links and rows that are about to be re-inserted, so that the bulk inserts below,
        ' which keep the loaded Ids, do not collide with existing keys.
        sqlstring = "delete from [CALRETECDataV2021].[dbo].[AirspaceATCController]
	                            where [ATCController_Id] in (select Id from [P2ATCControllers])"
        DB_Base.Database.ExecuteSqlCommand(sqlstring)

        sqlstring = "delete from [CALRETECDataV2021].[dbo].[Airspaces]
	                            where [Id] in (select Id from [CALRETECAirspaces])"
        DB_Base.Database.ExecuteSqlCommand(sqlstring)

        sqlstring = "delete from [CALRETECDataV2021].[dbo].[BoundaryPoints]
	                            where [Airspace_Id] in (select Id from [CALRETECAirspaces])"
        DB_Base.Database.ExecuteSqlCommand(sqlstring)

        Dim Connection = DB_Base.Database.Connection.ConnectionString

        ' The airspaces still carry the Ids they were loaded with, and KeepIdentity in BulkInsert
        ' writes those Ids as they are.
        BulkInsert(Connection, "Airspaces", Airspaces)
        BulkInsert(Connection, "BoundaryPoints", BoundaryPoints)
        BulkInsert(Connection, "P2AirspaceATCControllers", AirspaceATCControllers)
    End Sub

    ''' <summary>
    ''' Returns True only for Nullable(Of X), such as Integer?; String and List(Of Integer) give
    ''' False.
    ''' </summary>
    Private Shared Function IsNullableType(ByVal checkType As Type) As Boolean
        If checkType.IsGenericType Then
            Return checkType.GetGenericTypeDefinition() Is GetType(Nullable(Of ))
        End If
        Return False
    End Function

    ''' <summary>
    ''' Throws on any failure after tracing it; if the list holds no items, an empty table is
    ''' written.
    ''' </summary>
    Public Shared Sub BulkInsert(Of T)(connection As String, tableName As String, list As IList(Of T))
        Try
            ' KeepIdentity writes the items' own Id values instead of letting the server generate
            ' new ones.
            Using bulkCopy As New SqlBulkCopy(connection, SqlBulkCopyOptions.KeepIdentity)
                ' The whole list is sent as one batch; a value of zero also means a single batch.
                bulkCopy.BatchSize = list.Count
                bulkCopy.DestinationTableName = tableName

                Dim table As New DataTable()
                Dim props = TypeDescriptor.GetProperties(GetType(T))
                Dim propList As New List(Of PropertyDescriptor)
                Dim notNullProps As New List(Of PropertyDescriptor)
                'create the datatable, and add columns for each property in T
                For Each prop As PropertyDescriptor In props
                    ' Properties marked NotMapped are left out, matching the columns that Entity
                    ' Framework maps.
                    Dim NotMapped = prop.Attributes.Cast(Of Object).Select(Function(f) CType(f, Attribute)).Where(Function(b) TypeOf b Is DataAnnotations.Schema.NotMappedAttribute).FirstOrDefault
                    If Not prop.IsReadOnly AndAlso prop.PropertyType.IsPublic AndAlso NotMapped Is Nothing Then
                        If prop.PropertyType.Namespace.Equals("System") Then
                            bulkCopy.ColumnMappings.Add(prop.Name, prop.Name)
                            ' DataTable columns cannot be declared as Nullable(Of X), so the
                            ' underlying type is used; a Nothing value then becomes DBNull in the
                            ' row.
                            Dim columnType = If(IsNullableType(prop.PropertyType), Nullable.GetUnderlyingType(prop.PropertyType), prop.PropertyType)
                            table.Columns.Add(prop.Name, columnType)
                            propList.Add(prop)
                        ElseIf Not prop.PropertyType.IsGenericType Then
                            If prop.PropertyType.Name <> "Byte[]" Then
                                ' For example, a property named Airspace becomes a column named
                                ' Airspace_Id, but only if the destination table has such a
                                ' column.
                                Dim FKPropertyName = prop.Name & "_Id"
                                Dim sqlstring = "SELECT Column_Name 
                                    FROM INFORMATION_SCHEMA.COLUMNS
                                    WHERE TABLE_NAME = @p0 AND COLUMN_NAME = @p1"
                                ' Matches by table name alone, in any schema, and runs on DB_Base
                                ' regardless of the connection string that was passed in.
                                Dim dt = DB_Base.Database.SqlQuery(Of String)(sqlstring, New SqlClient.SqlParameter("@p0", tableName), New SqlClient.SqlParameter("@p1", FKPropertyName))

                                If dt.Count > 0 Then
                                    ' Prevents a duplicate column when a scalar Airspace_Id
                                    ' property was already added from the System branch.
                                    If Not table.Columns.Contains(prop.Name & "_Id") Then
                                        bulkCopy.ColumnMappings.Add(prop.Name & "_Id", prop.Name & "_Id")
                                        table.Columns.Add(prop.Name & "_Id", GetType(Integer))
                                        propList.Add(prop)
                                    End If
                                End If

                            End If
                        End If
                    End If
                Next

                ' One buffer is reused for every row; Rows.Add copies the values, so later items
                ' do not overwrite earlier rows.
                Dim values(propList.Count - 1) As Object
                For Each item In list
                    'fill the datatable with values for T.
                    For i As Integer = 0 To values.Length - 1
                        ' The order of propList matches the column order of the table, so
                        ' values(i) fills column i.
                        If propList(i).PropertyType.Namespace.Equals("System") Then
                            values(i) = propList(i).GetValue(item)
                        Else
                            Dim obj = propList(i).GetValue(item)
                            If obj IsNot Nothing Then
                                ' Late-bound access: the referenced object must expose an Id
                                ' property, or this throws and the whole insert fails.
                                values(i) = obj.Id
                            Else
                                values(i) = Nothing
                            End If
                        End If
                    Next
                    table.Rows.Add(values)
                Next
                ' Columns are mapped by name, so the table's column order need not match the order
                ' in the destination table.
                bulkCopy.WriteToServer(table)
            End Using
        Catch ex As Exception
            ' Any failure is traced and passed on, so the caller does not go on as if the rows
            ' were written.
            Trace.WriteLine("Bulk import error: " & ex.ToString)
            Throw
        End Try

    End Sub

    Private Shared Sub GetGlobalAirRoutingData()
        Dim folder As String

        ' Despite its name, folder holds the full path of GlobalData.txt in the executable's
        ' directory.
        folder = Path.GetDirectoryName(Application.ExecutablePath) & "\GlobalData.txt"

        If File.Exists(folder) Then

            Dim output = FileIO.FileSystem.ReadAllText(folder)
            If Not String.IsNullOrEmpty(output) Then
                Dim serializer = New System.Web.Script.Serialization.JavaScriptSerializer()
                ' The file must hold a JSON object of string values; if it has no "AIRAC" key, the
                ' dictionary lookup throws, and if the file is missing or empty, gAIRACCycle is
                ' left unchanged.
                gAIRACCycle = serializer.Deserialize(Of Dictionary(Of String, String))(output)("AIRAC")
            End If
        End If

    End Sub




End Class

