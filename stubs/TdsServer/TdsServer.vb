' Stand-in for SQL Server (LocalDB), which cannot run on this machine: a small listener on 127.0.0.1
' speaking the SQL Server wire protocol (TDS 7.x) to System.Data.SqlClient. It answers pre-login
' without encryption, takes the login (its AttachDbFilename, else its database, names the database:
' X.mdf stands for X.sqlite, mapped by the SQLite stand-in's SQLiteFiles), hands each SQL batch to
' SQLite and returns rows, row counts and errors the way SQL Server does. Only what the program's
' direct SqlClient statements need, and the bulk load of SqlBulkCopy (BulkLoad.vb): no encryption, no
' MARS, no RPC calls, no transactions.
Imports System.Data.SQLite
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace P2ATds

    ''' <summary>The listener: one thread accepts, one thread per client connection.</summary>
    Public Class TdsServer

        Private Shared ReadOnly Running As New Dictionary(Of Integer, TdsServer)
        Private ReadOnly _listener As TcpListener
        Private _spid As Integer = 50

        Public ReadOnly Property Port As Integer

        Private Sub New(port As Integer)
            _listener = New TcpListener(IPAddress.Loopback, port)
            _listener.Start()
            Me.Port = CType(_listener.LocalEndpoint, IPEndPoint).Port
            Dim t As New Thread(AddressOf AcceptLoop) With {.IsBackground = True, .Name = "TdsServer " & Me.Port}
            t.Start()
        End Sub

        ''' <summary>Starts a listener on 127.0.0.1:port once per process (port 0 picks a free port).</summary>
        Public Shared Function Start(port As Integer) As TdsServer
            SyncLock Running
                Dim s As TdsServer = Nothing
                If port <> 0 AndAlso Running.TryGetValue(port, s) Then Return s
                s = New TdsServer(port)
                Running(s.Port) = s
                Return s
            End SyncLock
        End Function

        Public Sub [Stop]()
            SyncLock Running
                Running.Remove(Port)
            End SyncLock
            _listener.Stop()
        End Sub

        Private Sub AcceptLoop()
            Do
                Dim client As TcpClient
                Try
                    client = _listener.AcceptTcpClient()
                Catch ex As Exception
                    Return ' stopped
                End Try
                Try
                    Dim session As New TdsSession(client, Interlocked.Increment(_spid))
                    Dim t As New Thread(AddressOf session.Run) With {.IsBackground = True, .Name = "TdsSession"}
                    t.Start()
                Catch ex As Exception
                    client.Close()
                End Try
            Loop
        End Sub
    End Class

    ''' <summary>One client connection: reads TDS messages and answers them.</summary>
    Partial Friend Class TdsSession
        Private Const PktSqlBatch As Byte = &H1, PktRpc As Byte = &H3, PktReply As Byte = &H4,
            PktAttention As Byte = &H6, PktBulkLoad As Byte = &H7, PktTransaction As Byte = &HE, PktLogin7 As Byte = &H10, PktPreLogin As Byte = &H12
        Private Const PacketSize As Integer = 4096
        Private Const CurCmdSelect As Integer = &HC1
        Private Const ServerName As String = "127.0.0.1"

        Private ReadOnly _client As TcpClient
        Private ReadOnly _stream As NetworkStream
        Private ReadOnly _spid As Integer
        Private _tdsVersion As UInteger = &H74000004UI
        Private _db As SQLiteConnection
        Private _dbName As String = "master"

        Public Sub New(client As TcpClient, spid As Integer)
            _client = client
            _stream = client.GetStream()
            _spid = spid
        End Sub

        Public Sub Run()
            Try
                Do
                    Dim type As Byte
                    Dim msg = ReadMessage(type)
                    If msg Is Nothing Then Exit Do
                    Select Case type
                        Case PktPreLogin : Send(PreLoginReply())
                        Case PktLogin7 : Send(Login(msg))
                        Case PktSqlBatch : Send(Batch(msg))
                        Case PktAttention
                            Dim w As New TdsWriter : w.Done(&H20, 0, 0) : Send(w)
                        Case PktRpc
                            Send(ErrorReply(2812, "Could not find stored procedure: remote procedure calls (parameterised commands) are not served here."))
                        Case PktBulkLoad : Send(BulkLoad(msg))
                        Case PktTransaction
                            Send(ErrorReply(3910, "Transactions are not served here."))
                        Case Else
                            Send(ErrorReply(50000, "TDS message type " & type & " is not served here."))
                    End Select
                Loop
            Catch ex As Exception
                ' The client has gone, or sent what this listener cannot read: the connection ends,
                ' as SQL Server ends it; the program's process goes on.
            Finally
                If _db IsNot Nothing Then _db.Dispose()
                _client.Close()
            End Try
        End Sub

        ' ---- packets ----

        ''' <summary>Reads one message (packets up to end-of-message); Nothing when the client has gone.</summary>
        Private Function ReadMessage(ByRef type As Byte) As Byte()
            Dim body As New MemoryStream
            Dim header(7) As Byte
            Do
                If Not ReadExactly(header, 8) Then Return Nothing
                type = header(0)
                Dim length = (CInt(header(2)) << 8) Or header(3)
                Dim data(length - 9) As Byte
                If length > 8 AndAlso Not ReadExactly(data, length - 8) Then Return Nothing
                body.Write(data, 0, length - 8)
                If (header(1) And 1) <> 0 Then Return body.ToArray()
            Loop
        End Function

        Private Function ReadExactly(buf As Byte(), count As Integer) As Boolean
            Dim got = 0
            While got < count
                Dim n = _stream.Read(buf, got, count - got)
                If n <= 0 Then Return False
                got += n
            End While
            Return True
        End Function

        Private Sub Send(w As TdsWriter)
            Dim data = w.ToArray()
            Dim offset = 0, packetId = 1
            Do
                Dim n = Math.Min(PacketSize - 8, data.Length - offset)
                Dim last = offset + n >= data.Length
                Dim pkt(n + 7) As Byte
                pkt(0) = PktReply
                pkt(1) = If(last, CByte(1), CByte(0))
                pkt(2) = CByte((n + 8) >> 8) : pkt(3) = CByte((n + 8) And &HFF)
                pkt(4) = CByte((_spid >> 8) And &HFF) : pkt(5) = CByte(_spid And &HFF)
                pkt(6) = CByte(packetId And &HFF)
                Buffer.BlockCopy(data, offset, pkt, 8, n)
                _stream.Write(pkt, 0, pkt.Length)
                offset += n : packetId += 1
                If last Then Exit Do
            Loop
        End Sub

        ' ---- pre-login and login ----

        ''' <summary>Version 15.0.2000, encryption not supported, no MARS.</summary>
        Private Function PreLoginReply() As TdsWriter
            Dim opts = {New Byte() {0, &HF, 0, &H7, &HD0, 0, 0}, New Byte() {1, 2}, New Byte() {2, 0}, New Byte() {3}, New Byte() {4, 0}}
            Dim w As New TdsWriter
            Dim offset = opts.Length * 5 + 1
            For Each o In opts
                w.Byte1(o(0)) : w.UInt16BE(offset) : w.UInt16BE(o.Length - 1)
                offset += o.Length - 1
            Next
            w.Byte1(&HFF)
            For Each o In opts
                w.Bytes(o, 1, o.Length - 1)
            Next
            Return w
        End Function

        Private Shared Function LoginString(msg As Byte(), fieldPos As Integer) As String
            Dim offset = BitConverter.ToUInt16(msg, fieldPos)
            Dim chars = BitConverter.ToUInt16(msg, fieldPos + 2)
            If chars = 0 OrElse offset + chars * 2 > msg.Length Then Return ""
            Return Encoding.Unicode.GetString(msg, offset, chars * 2)
        End Function

        Private Function Login(msg As Byte()) As TdsWriter
            _tdsVersion = BitConverter.ToUInt32(msg, 4)
            Dim database = LoginString(msg, 68)
            Dim attach = LoginString(msg, 82)
            Dim name = If(attach <> "", attach, database)
            Try
                If name <> "" Then
                    _db = OpenDatabase(name)
                    _dbName = If(database <> "", database, name)
                Else
                    _db = New SQLiteConnection("Data Source=:memory:")
                    _db.Open()
                End If
            Catch ex As Exception
                Dim e As New TdsWriter
                e.ErrorToken(5120, 101, 16, "Unable to open the physical file """ & name & """. " & ex.Message, ServerName)
                e.ErrorToken(18456, 1, 14, "Login failed for user '" & LoginString(msg, 40) & "'.", ServerName)
                e.Done(&H2, 0, 0)
                Return e
            End Try
            Dim w As New TdsWriter
            w.EnvChangeText(1, _dbName, "master")
            w.EnvChangeCollation()
            w.EnvChangeText(4, PacketSize.ToString, PacketSize.ToString)
            w.LoginAck(_tdsVersion, "Microsoft SQL Server", &HF, 0, 2000)
            w.Done(0, 0, 0)
            Return w
        End Function

        ''' <summary>The .sqlite file that a .mdf path or database name stands for; it must exist, as an .mdf must.</summary>
        Friend Shared Function OpenDatabase(mdfOrName As String) As SQLiteConnection
            Dim file = P2ASQLite.SQLiteFiles.SQLiteFileFor(mdfOrName)
            Dim b As New SQLiteConnectionStringBuilder With {.DataSource = file, .FailIfMissing = True}
            Dim cn As New SQLiteConnection(b.ConnectionString)
            cn.Open()
            Return cn
        End Function

        ' ---- SQL batches ----

        Private Function Batch(msg As Byte()) As TdsWriter
            Dim start = 0
            ' From TDS 7.2 on a batch begins with ALL_HEADERS (its total length first).
            If _tdsVersion >= &H72000000UI AndAlso msg.Length >= 4 Then start = CInt(BitConverter.ToUInt32(msg, 0))
            Dim sql = Encoding.Unicode.GetString(msg, start, msg.Length - start)
            Dim w As New TdsWriter
            ' The last DONE (status, row count, command: SELECT's count is not a count of changed rows),
            ' written once the next one is known.
            Dim pending As Tuple(Of Integer, Long, Integer) = Nothing
            Try
                If BulkCopyBatch(sql, w) Then Return w
                sql = P2ASQLite.SqlServerNames.Rewrite(sql, P2ASQLite.SqlServerNames.TableNames(_db))
                Using cmd = _db.CreateCommand()
                    cmd.CommandText = sql
                    Using rdr = cmd.ExecuteReader()
                        Do
                            If rdr.FieldCount > 0 Then
                                Dim rows = ResultSet.Read(rdr)
                                If pending IsNot Nothing Then w.Done(&H11, pending.Item3, pending.Item2)
                                w.ColMetadata(rows)
                                For Each r In rows.Rows
                                    w.Row(rows, r)
                                Next
                                pending = Tuple.Create(&H10, CLng(rows.Rows.Count), CurCmdSelect)
                            End If
                        Loop While rdr.NextResult()
                        If pending Is Nothing Then
                            pending = Tuple.Create(If(rdr.RecordsAffected >= 0, &H10, 0), CLng(Math.Max(rdr.RecordsAffected, 0)), 0)
                        End If
                    End Using
                End Using
                w.Done(pending.Item1, pending.Item3, pending.Item2)
            Catch ex As Exception
                If pending IsNot Nothing Then w.Done(&H11, pending.Item3, pending.Item2)
                Dim m = SqlErrors.FromException(ex)
                w.ErrorToken(m.Item1, 1, 16, m.Item2, ServerName)
                w.Done(&H2, 0, 0)
            End Try
            Return w
        End Function

        Private Function ErrorReply(number As Integer, text As String) As TdsWriter
            Dim w As New TdsWriter
            w.ErrorToken(number, 1, 16, text, ServerName)
            w.Done(&H2, 0, 0)
            Return w
        End Function
    End Class

End Namespace
