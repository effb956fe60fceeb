' Stand-in for SQL Server LocalDB, which cannot run on this machine: Entity Framework 6 runs on
' SQLite (System.Data.SQLite.EF6) instead. The program keeps its SQL Server entity connection
' strings (provider System.Data.SqlClient, AttachDbFilename=...\Name.mdf) and its SQL Server SSDL;
' this configuration answers the invariant name System.Data.SqlClient with SQLite's factory and
' provider services, and maps each .mdf file to Name.sqlite in the data folder (appSettings key
' P2ADataFolder, else the .mdf's own folder). A missing .sqlite file is created from the seed
' script P2ANavData.sql (appSettings key P2ANavDataScript, else the data folder or <exe>/Data).
' The store connection's string names the SQLite file first and keeps the SQL Server keys after it
' (its server as Server), so code that hands it to SqlClient reaches the same file through the SQL
' Server stand-in (stubs/TdsServer). The program's own SQL may name tables as SQL Server does (dbo.X).
' App.config selects it: <entityFramework codeConfigurationType="P2ASQLite.SQLiteDbConfiguration, SQLiteEF6">.
Imports System.Configuration
Imports System.Data.Common
Imports System.Data.Entity
Imports System.Data.Entity.Core.Common
Imports System.Data.Entity.Core.EntityClient
Imports System.Data.Entity.Infrastructure
Imports System.Data.Entity.Infrastructure.Interception
Imports System.Data.SQLite
Imports System.Data.SQLite.EF6
Imports System.IO
Imports System.Text.RegularExpressions

Namespace P2ASQLite

    Public Class SQLiteDbConfiguration
        Inherits DbConfiguration

        Public Const SqlServerInvariantName As String = "System.Data.SqlClient"

        Public Sub New()
            ' The services class of the EF6 provider is not public; its factory hands it out.
            Dim services = CType(CType(SQLiteProviderFactory.Instance, IServiceProvider).GetService(GetType(DbProviderServices)), DbProviderServices)
            SetProviderFactory(SqlServerInvariantName, SQLiteFactory.Instance)
            SetProviderServices(SqlServerInvariantName, services)
            ' The netstandard SQLiteConnection names no DbProviderFactory by itself.
            SetProviderFactoryResolver(New SQLiteProviderFactoryResolver)
            SetDefaultConnectionFactory(New SQLiteFileConnectionFactory)
            SetManifestTokenResolver(New SqlServerManifestTokenResolver)
            AddInterceptor(New LocalDBToSQLiteInterceptor)
            AddInterceptor(New SqlServerNamesInterceptor)
        End Sub
    End Class

    ''' <summary>Answers SQLite's factory for SQLite connections and EF's for entity connections.</summary>
    Public Class SQLiteProviderFactoryResolver
        Implements IDbProviderFactoryResolver
        Public Function ResolveProviderFactory(connection As DbConnection) As DbProviderFactory Implements IDbProviderFactoryResolver.ResolveProviderFactory
            If TypeOf connection Is SQLiteConnection Then Return SQLiteFactory.Instance
            If TypeOf connection Is EntityConnection Then Return EntityProviderFactory.Instance
            Dim f = DbProviderFactories.GetFactory(connection.GetType.Namespace)
            Return f
        End Function
    End Class

    ''' <summary>The store model is written for SQL Server 2012; SQLite's manifest reads the same token.</summary>
    Public Class SqlServerManifestTokenResolver
        Implements IManifestTokenResolver
        Public Function ResolveManifestToken(connection As DbConnection) As String Implements IManifestTokenResolver.ResolveManifestToken
            Return "2012"
        End Function
    End Class

    ''' <summary>A plain name or .mdf path opens the matching .sqlite file.</summary>
    Public Class SQLiteFileConnectionFactory
        Implements IDbConnectionFactory
        Public Function CreateConnection(nameOrConnectionString As String) As DbConnection Implements IDbConnectionFactory.CreateConnection
            Dim cn As New SQLiteConnection
            If nameOrConnectionString.Contains("=") Then
                cn.ConnectionString = SQLiteFiles.ToSQLiteConnectionString(nameOrConnectionString)
            Else
                cn.ConnectionString = SQLiteFiles.ToSQLiteConnectionString("AttachDbFilename=" & nameOrConnectionString)
            End If
            Return cn
        End Function
    End Class

    ''' <summary>Maps SQL Server (LocalDB) connection strings to SQLite files.</summary>
    Public NotInheritable Class SQLiteFiles
        Private Shared ReadOnly Created As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>The folder of the .sqlite files: appSettings P2ADataFolder, else the .mdf's folder.</summary>
        Public Shared Function DataFolder(mdfPath As String) As String
            Dim folder = ConfigurationManager.AppSettings("P2ADataFolder")
            If Not String.IsNullOrEmpty(folder) Then
                If Not Path.IsPathRooted(folder) Then folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, folder)
                Return folder
            End If
            Dim d = Path.GetDirectoryName(NormalizePath(mdfPath))
            If String.IsNullOrEmpty(d) Then d = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data")
            Return d
        End Function

        Private Shared Function NormalizePath(p As String) As String
            If p Is Nothing Then Return ""
            If Path.DirectorySeparatorChar <> "\"c Then p = p.Replace("\"c, Path.DirectorySeparatorChar)
            Return p
        End Function

        ''' <summary>The .sqlite file standing for a database file or name (Name.mdf gives Name.sqlite).</summary>
        Public Shared Function SQLiteFileFor(mdfPath As String) As String
            Dim name = Path.GetFileNameWithoutExtension(NormalizePath(mdfPath))
            Return Path.Combine(DataFolder(mdfPath), name & ".sqlite")
        End Function

        ''' <summary>
        ''' The file that stands for a database file (X.mdf) the program looks for or copies: the
        ''' SQLite file, created from the seed script when missing, as on opening it.
        ''' </summary>
        Public Shared Function DatabaseFileFor(mdfPath As String) As String
            Dim file = SQLiteFileFor(mdfPath)
            EnsureDatabase(file)
            Return file
        End Function

        ''' <summary>
        ''' Turns a SQL Server connection string into a SQLite one: AttachDbFilename (else Initial
        ''' Catalog, else Data Source) names the database. A SQLite connection string passes unchanged.
        ''' </summary>
        Public Shared Function ToSQLiteConnectionString(sqlServer As String) As String
            Dim b As New DbConnectionStringBuilder
            b.ConnectionString = sqlServer
            Dim db As String = Nothing
            For Each k In {"AttachDbFilename", "Initial Catalog", "Database", "Data Source"}
                If b.ContainsKey(k) AndAlso Not String.IsNullOrEmpty(CStr(b(k))) Then db = CStr(b(k)) : Exit For
            Next
            If db Is Nothing Then Return sqlServer
            If db.EndsWith(".sqlite", StringComparison.OrdinalIgnoreCase) OrElse db = ":memory:" Then
                If Not b.ContainsKey("AttachDbFilename") AndAlso Not b.ContainsKey("Initial Catalog") Then Return sqlServer
            End If
            If db.StartsWith("(LocalDB)", StringComparison.OrdinalIgnoreCase) Then Return sqlServer
            Dim file = SQLiteFileFor(db)
            EnsureDatabase(file)
            Dim s As New SQLiteConnectionStringBuilder
            s.DataSource = file
            ' SQLite reads its Data Source and passes over the SQL Server keys; SqlClient takes the
            ' last of Data Source and Server. The password is left out, as SQL Server leaves it out
            ' of an opened connection's string (and SQLite would take it for an encryption key).
            If b.ContainsKey("Data Source") AndAlso Not b.ContainsKey("Server") Then b("Server") = b("Data Source")
            b.Remove("Data Source")
            b.Remove("Password")
            Return s.ConnectionString & ";" & b.ConnectionString
        End Function

        ''' <summary>Creates a missing database from the seed script, once per file.</summary>
        Public Shared Sub EnsureDatabase(file As String)
            SyncLock Created
                If Created.Contains(file) Then Return
                Created.Add(file)
                If IO.File.Exists(file) Then Return
                Dim script = SeedScript(file)
                If script Is Nothing Then Return
                Directory.CreateDirectory(Path.GetDirectoryName(file))
                Using cn As New SQLiteConnection("Data Source=" & file)
                    cn.Open()
                    Using tx = cn.BeginTransaction
                        Using cmd = cn.CreateCommand
                            cmd.Transaction = tx
                            cmd.CommandText = IO.File.ReadAllText(script)
                            cmd.ExecuteNonQuery()
                        End Using
                        tx.Commit()
                    End Using
                End Using
            End SyncLock
        End Sub

        Private Shared Function SeedScript(file As String) As String
            Dim s = ConfigurationManager.AppSettings("P2ANavDataScript")
            If Not String.IsNullOrEmpty(s) Then
                If Not Path.IsPathRooted(s) Then s = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, s)
                If IO.File.Exists(s) Then Return s
            End If
            For Each candidate In {Path.Combine(Path.GetDirectoryName(file), "P2ANavData.sql"),
                                   Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "P2ANavData.sql")}
                If IO.File.Exists(candidate) Then Return candidate
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' The program's own SQL (Database.ExecuteSqlCommand, SqlQuery) names tables as SQL Server does
    ''' (DELETE FROM dbo.BoundaryPoints); SQLite gets the table names alone. The SQL that Entity
    ''' Framework writes for SQLite names no schema and passes unchanged.
    ''' </summary>
    Public Class SqlServerNamesInterceptor
        Inherits DbCommandInterceptor

        Private Shared ReadOnly DboQualified As New Regex("(\bdbo|\[dbo\])\s*\.", RegexOptions.IgnoreCase)

        Private Shared Sub Rewrite(command As DbCommand)
            Dim cn = TryCast(command.Connection, SQLiteConnection)
            If cn Is Nothing OrElse Not DboQualified.IsMatch(command.CommandText) Then Return
            command.CommandText = SqlServerNames.Rewrite(command.CommandText, SqlServerNames.TableNames(cn))
        End Sub

        Public Overrides Sub NonQueryExecuting(command As DbCommand, interceptionContext As DbCommandInterceptionContext(Of Integer))
            Rewrite(command)
        End Sub
        Public Overrides Sub ReaderExecuting(command As DbCommand, interceptionContext As DbCommandInterceptionContext(Of DbDataReader))
            Rewrite(command)
        End Sub
        Public Overrides Sub ScalarExecuting(command As DbCommand, interceptionContext As DbCommandInterceptionContext(Of Object))
            Rewrite(command)
        End Sub
    End Class

    ''' <summary>
    ''' Entity Framework sets the store connection's connection string through this interception
    ''' point; a SQLite connection gets the SQLite form of the SQL Server string instead.
    ''' </summary>
    Public Class LocalDBToSQLiteInterceptor
        Implements IDbConnectionInterceptor

        Public Sub ConnectionStringSetting(connection As DbConnection, interceptionContext As DbConnectionPropertyInterceptionContext(Of String)) Implements IDbConnectionInterceptor.ConnectionStringSetting
            If TypeOf connection Is SQLiteConnection AndAlso interceptionContext.Value IsNot Nothing Then
                connection.ConnectionString = SQLiteFiles.ToSQLiteConnectionString(interceptionContext.Value)
                interceptionContext.SuppressExecution()
            End If
        End Sub

        Public Sub BeganTransaction(connection As DbConnection, interceptionContext As BeginTransactionInterceptionContext) Implements IDbConnectionInterceptor.BeganTransaction
        End Sub
        Public Sub BeginningTransaction(connection As DbConnection, interceptionContext As BeginTransactionInterceptionContext) Implements IDbConnectionInterceptor.BeginningTransaction
        End Sub
        Public Sub Closed(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext) Implements IDbConnectionInterceptor.Closed
        End Sub
        Public Sub Closing(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext) Implements IDbConnectionInterceptor.Closing
        End Sub
        Public Sub ConnectionStringGetting(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext(Of String)) Implements IDbConnectionInterceptor.ConnectionStringGetting
        End Sub
        Public Sub ConnectionStringGot(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext(Of String)) Implements IDbConnectionInterceptor.ConnectionStringGot
        End Sub
        Public Sub ConnectionStringSet(connection As DbConnection, interceptionContext As DbConnectionPropertyInterceptionContext(Of String)) Implements IDbConnectionInterceptor.ConnectionStringSet
        End Sub
        Public Sub ConnectionTimeoutGetting(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext(Of Integer)) Implements IDbConnectionInterceptor.ConnectionTimeoutGetting
        End Sub
        Public Sub ConnectionTimeoutGot(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext(Of Integer)) Implements IDbConnectionInterceptor.ConnectionTimeoutGot
        End Sub
        Public Sub DatabaseGetting(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext(Of String)) Implements IDbConnectionInterceptor.DatabaseGetting
        End Sub
        Public Sub DatabaseGot(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext(Of String)) Implements IDbConnectionInterceptor.DatabaseGot
        End Sub
        Public Sub DataSourceGetting(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext(Of String)) Implements IDbConnectionInterceptor.DataSourceGetting
        End Sub
        Public Sub DataSourceGot(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext(Of String)) Implements IDbConnectionInterceptor.DataSourceGot
        End Sub
        Public Sub Disposed(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext) Implements IDbConnectionInterceptor.Disposed
        End Sub
        Public Sub Disposing(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext) Implements IDbConnectionInterceptor.Disposing
        End Sub
        Public Sub EnlistedTransaction(connection As DbConnection, interceptionContext As EnlistTransactionInterceptionContext) Implements IDbConnectionInterceptor.EnlistedTransaction
        End Sub
        Public Sub EnlistingTransaction(connection As DbConnection, interceptionContext As EnlistTransactionInterceptionContext) Implements IDbConnectionInterceptor.EnlistingTransaction
        End Sub
        Public Sub Opened(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext) Implements IDbConnectionInterceptor.Opened
        End Sub
        Public Sub Opening(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext) Implements IDbConnectionInterceptor.Opening
        End Sub
        Public Sub ServerVersionGetting(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext(Of String)) Implements IDbConnectionInterceptor.ServerVersionGetting
        End Sub
        Public Sub ServerVersionGot(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext(Of String)) Implements IDbConnectionInterceptor.ServerVersionGot
        End Sub
        Public Sub StateGetting(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext(Of ConnectionState)) Implements IDbConnectionInterceptor.StateGetting
        End Sub
        Public Sub StateGot(connection As DbConnection, interceptionContext As DbConnectionInterceptionContext(Of ConnectionState)) Implements IDbConnectionInterceptor.StateGot
        End Sub
    End Class

End Namespace
