' Part of the SQL Server stand-in (see TdsServer.vb): points the program's SQL Server connection
' strings at the stand-in when App.config's appSettings key "SqlServerDataSource" names it (for
' example "127.0.0.1,14330"; without the key they stay on LocalDB), starts the listener in this
' process on first use when that names 127.0.0.1, and creates a missing grammar database, seeded
' from the pilot grammar file (appSettings key "P2AGrammarFile", else the first *.grxml file in
' <exe>\Data).
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports System.IO
Imports System.Net.Sockets

Namespace P2ATds

    Public NotInheritable Class LocalSqlServer

        Public Const DataSourceKey As String = "SqlServerDataSource"
        Public Const GrammarFileKey As String = "P2AGrammarFile"

        Private Shared ReadOnly Seeding As New Object

        ''' <summary>
        ''' The connection string with its data source set to the stand-in (SQL login instead of
        ''' Windows authentication, which the client cannot do on this machine); unchanged without the setting.
        ''' </summary>
        Public Shared Function Redirect(sqlConnStr As String) As String
            Dim dataSource = ConfigurationManager.AppSettings(DataSourceKey)
            If String.IsNullOrEmpty(dataSource) Then Return sqlConnStr
            Dim b As New SqlConnectionStringBuilder(sqlConnStr)
            b.DataSource = dataSource
            b.IntegratedSecurity = False
            b.UserID = "P2A"
            b.Password = ""
            EnsureListening(dataSource)
            Return b.ToString
        End Function

        ''' <summary>As Redirect, for a grammar database: a missing one is created and seeded first.</summary>
        Public Shared Function RedirectGrammar(sqlConnStr As String) As String
            If String.IsNullOrEmpty(ConfigurationManager.AppSettings(DataSourceKey)) Then Return sqlConnStr
            Dim mdf = New SqlConnectionStringBuilder(sqlConnStr).AttachDBFilename
            If Not String.IsNullOrEmpty(mdf) Then GrammarDatabaseFile(mdf)
            Return Redirect(sqlConnStr)
        End Function

        ''' <summary>
        ''' The file that stands for a grammar database file (X.mdf) the program looks for: with the
        ''' setting, the SQLite file, created and seeded when missing as on opening it; else the .mdf.
        ''' </summary>
        Public Shared Function GrammarDatabaseFile(mdf As String) As String
            If String.IsNullOrEmpty(ConfigurationManager.AppSettings(DataSourceKey)) Then Return mdf
            Dim file = P2ASQLite.SQLiteFiles.SQLiteFileFor(mdf)
            EnsureGrammarDatabase(file)
            Return file
        End Function

        ''' <summary>Starts the listener here when the data source is 127.0.0.1/localhost,port.</summary>
        Public Shared Sub EnsureListening(dataSource As String)
            Dim ds = dataSource.Trim
            If ds.StartsWith("tcp:", StringComparison.OrdinalIgnoreCase) Then ds = ds.Substring(4)
            Dim parts = ds.Split(","c)
            Dim host = parts(0).Trim.ToLowerInvariant
            If host <> "127.0.0.1" AndAlso host <> "localhost" Then Return
            Dim port = 1433
            If parts.Length > 1 Then port = Integer.Parse(parts(1).Trim)
            Try
                TdsServer.Start(port)
            Catch ex As SocketException
                ' The port is taken: a stand-alone listener (TdsServer.exe) already serves it.
            End Try
        End Sub

        ''' <summary>
        ''' Creates the grammar database when its file is missing: the tables the program reads
        ''' (DriverStuff.Grammar.Value and GrammarData(ID, Grammar, DateChanged)), each holding the
        ''' pilot grammar. Without a grammar file nothing is created, and opening it fails as a missing .mdf does.
        ''' </summary>
        Public Shared Sub EnsureGrammarDatabase(sqliteFile As String)
            SyncLock Seeding
                If File.Exists(sqliteFile) Then Return
                Dim grxml = GrammarFile()
                If grxml Is Nothing Then Return
                Directory.CreateDirectory(Path.GetDirectoryName(sqliteFile))
                Using cn As New SQLiteConnection("Data Source=" & sqliteFile)
                    cn.Open()
                    Using cmd = cn.CreateCommand
                        cmd.CommandText = "CREATE TABLE Grammar (Value NVARCHAR);" &
                            "CREATE TABLE GrammarData (ID INT, Grammar NVARCHAR, DateChanged DATETIME);" &
                            "INSERT INTO Grammar (Value) VALUES (@g);" &
                            "INSERT INTO GrammarData (ID, Grammar, DateChanged) VALUES (1, @g, @d);"
                        cmd.Parameters.AddWithValue("@g", File.ReadAllText(grxml))
                        cmd.Parameters.AddWithValue("@d", File.GetLastWriteTime(grxml))
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
            End SyncLock
        End Sub

        Private Shared Function GrammarFile() As String
            Dim baseDir = AppDomain.CurrentDomain.BaseDirectory
            Dim s = ConfigurationManager.AppSettings(GrammarFileKey)
            If Not String.IsNullOrEmpty(s) Then
                s = s.Replace("\"c, Path.DirectorySeparatorChar)
                If Not Path.IsPathRooted(s) Then s = Path.Combine(baseDir, s)
                Return If(File.Exists(s), s, Nothing)
            End If
            Dim dataDir = Path.Combine(baseDir, "Data")
            If Not Directory.Exists(dataDir) Then Return Nothing
            Return Directory.GetFiles(dataDir, "*.grxml").OrderBy(Function(f) f, StringComparer.Ordinal).FirstOrDefault
        End Function
    End Class

End Namespace
