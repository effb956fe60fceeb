' Part of the SQL Server stand-in (see TdsServer.vb): the bulk load SqlBulkCopy sends. It first asks
' for the destination table's shape in one batch (select @@trancount; SET FMTONLY ON select * from T
' SET FMTONLY OFF exec ..sp_tablecollations_100 N'.[T]'), answered from the SQLite table: no open
' transaction, the columns with their types, nullability and identity (an INTEGER PRIMARY KEY), and
' each column's collation. Then "insert bulk T (...)" names the table, and a bulk-load message carries
' the columns (as answered) and the rows, which go into the table in one transaction. The client
' sends identity columns only when it keeps identity (SqlBulkCopyOptions.KeepIdentity); otherwise
' SQLite numbers the rows.
Imports System.Data.SQLite
Imports System.Text
Imports System.Text.RegularExpressions

Namespace P2ATds

    Partial Friend Class TdsSession
        Private Const PktTokenColMetadata As Byte = &H81, PktTokenRow As Byte = &HD1, PktTokenDone As Byte = &HFD
        Private Const CollationName As String = "SQL_Latin1_General_CP1_CI_AS"

        Private Shared ReadOnly ShapeQuery As New Regex("^\s*select @@trancount;\s*SET FMTONLY ON\s+select \* from (?<t>.+?)\s+SET FMTONLY OFF\s+exec \S*\.\.sp_tablecollations_\d+ N'.*'\s*$",
                                                        RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private Shared ReadOnly InsertBulk As New Regex("^\s*insert\s+bulk\s+(?<t>.+?)\s*\(", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        ''' <summary>The table of the last insert bulk statement, which the next bulk load fills.</summary>
        Private _bulkTable As String

        ''' <summary>Answers the bulk copy's two batches into w; False for any other batch.</summary>
        Private Function BulkCopyBatch(sql As String, w As TdsWriter) As Boolean
            Dim m = ShapeQuery.Match(sql)
            If m.Success Then
                Dim tranCount As New ResultSet
                tranCount.Names.Add("") : tranCount.Kinds.Add(ColKind.Int) : tranCount.Rows.Add({CObj(0)})
                w.ColMetadata(tranCount) : w.Row(tranCount, tranCount.Rows(0)) : w.Done(&H11, CurCmdSelect, 1)
                Dim cols = TableColumns(TableOf(m.Groups("t").Value))
                w.ColMetadata(cols) : w.Done(&H11, CurCmdSelect, 0)
                Dim coll As New ResultSet
                coll.Names.AddRange({"colid", "name", "tds_collation_100", "collation_name"})
                coll.Kinds.AddRange({ColKind.Int, ColKind.NVarChar, ColKind.VarBinary, ColKind.NVarChar})
                For i = 0 To cols.Names.Count - 1
                    Dim isText = cols.Kinds(i) = ColKind.NVarChar
                    coll.Rows.Add({CObj(i + 1), cols.Names(i), If(isText, TdsWriter.Collation, DBNull.Value), If(isText, CollationName, DBNull.Value)})
                Next
                w.ColMetadata(coll)
                For Each r In coll.Rows
                    w.Row(coll, r)
                Next
                w.Done(&H10, CurCmdSelect, coll.Rows.Count)
                Return True
            End If
            m = InsertBulk.Match(sql)
            If Not m.Success Then Return False
            _bulkTable = TableOf(m.Groups("t").Value)
            w.Done(0, 0, 0)
            Return True
        End Function

        ''' <summary>The SQLite table a one- to three-part SQL Server name stands for; a missing one fails as SQL Server's does.</summary>
        Private Function TableOf(name As String) As String
            Dim table = P2ASQLite.SqlServerNames.Unquote(name.Split("."c).Last.Trim)
            Dim found = P2ASQLite.SqlServerNames.TableNames(_db).FirstOrDefault(Function(t) String.Equals(t, table, StringComparison.OrdinalIgnoreCase))
            If found Is Nothing Then Throw New SQLiteException(SQLiteErrorCode.Error, "no such table: " & name)
            Return found
        End Function

        ''' <summary>The table's columns as an empty result (SET FMTONLY ON): types, nullability, identity.</summary>
        Private Function TableColumns(table As String) As ResultSet
            Dim rs As New ResultSet
            Dim keys As New List(Of Integer)
            Using cmd = _db.CreateCommand()
                cmd.CommandText = "PRAGMA table_info(" & Quote(table) & ")"
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        Dim declared = Convert.ToString(r("type")).ToUpperInvariant
                        rs.Names.Add(CStr(r("name")))
                        rs.Kinds.Add(ResultSet.KindOf(declared, Enumerable.Empty(Of Object)))
                        rs.Flags.Add(If(CLng(r("notnull")) <> 0, 0, TdsWriter.FlagNullable))
                        If CLng(r("pk")) <> 0 Then keys.Add(rs.Names.Count - 1)
                    End While
                End Using
            End Using
            ' A single INTEGER PRIMARY KEY is SQLite's row id, numbered as an identity column is.
            If keys.Count = 1 AndAlso rs.Kinds(keys(0)) = ColKind.Int Then rs.Flags(keys(0)) = TdsWriter.FlagIdentity
            Return rs
        End Function

        Private Shared Function Quote(name As String) As String
            Return """" & name.Replace("""", """""") & """"
        End Function

        ''' <summary>A bulk-load message: its COLMETADATA and ROW tokens go into the table of the last insert bulk.</summary>
        Private Function BulkLoad(msg As Byte()) As TdsWriter
            Dim w As New TdsWriter
            Try
                If _bulkTable Is Nothing Then Throw New InvalidOperationException("A bulk load must follow an insert bulk statement.")
                Dim r As New TdsReader(msg)
                If r.Byte1 <> PktTokenColMetadata Then Throw New InvalidOperationException("A bulk load begins with its columns.")
                Dim cols As New List(Of Tuple(Of String, Integer, Integer)) ' name, type, length
                For i = 1 To r.UInt16
                    r.Skip(If(_tdsVersion >= &H72000000UI, 4, 2)) ' user type
                    r.UInt16()                                     ' flags
                    Dim type = r.Byte1, length As Integer
                    Select Case type
                        Case &HE7 : length = r.UInt16 : r.Skip(5)  ' NVARCHAR and its collation
                        Case &HA5 : length = r.UInt16              ' VARBINARY
                        Case &H26, &H6D, &H68, &H6F : length = r.Byte1
                        Case &H30, &H32, &H34, &H38, &H3A, &H3B, &H3D, &H3E, &H7F : length = -1 ' not null: no length
                        Case Else : Throw New NotSupportedException("Bulk load of column type 0x" & type.ToString("X2") & " is not served here.")
                    End Select
                    cols.Add(Tuple.Create(r.BVarChar, CInt(type), length))
                Next
                Dim rows As New List(Of Object())
                Do
                    Dim token = r.Byte1
                    If token = PktTokenDone Then Exit Do
                    If token <> PktTokenRow Then Throw New InvalidOperationException("Unexpected token 0x" & token.ToString("X2") & " in a bulk load.")
                    rows.Add(cols.Select(Function(c) r.Value(c.Item2, c.Item3)).ToArray)
                Loop
                Using tx = _db.BeginTransaction()
                    Using cmd = _db.CreateCommand()
                        cmd.Transaction = tx
                        cmd.CommandText = "INSERT INTO " & Quote(_bulkTable) & " (" & String.Join(", ", cols.Select(Function(c) Quote(c.Item1))) &
                            ") VALUES (" & String.Join(", ", cols.Select(Function(c, i) "@p" & i)) & ")"
                        For Each row In rows
                            cmd.Parameters.Clear()
                            For i = 0 To row.Length - 1
                                cmd.Parameters.AddWithValue("@p" & i, row(i))
                            Next
                            cmd.ExecuteNonQuery()
                        Next
                    End Using
                    tx.Commit()
                End Using
                w.Done(&H10, 0, rows.Count)
            Catch ex As Exception
                Dim m = SqlErrors.FromException(ex)
                w.ErrorToken(m.Item1, 1, 16, m.Item2, ServerName)
                w.Done(&H2, 0, 0)
            Finally
                _bulkTable = Nothing
            End Try
            Return w
        End Function
    End Class

    ''' <summary>Reads the TDS values of a bulk load, in the types the columns were answered with.</summary>
    Friend Class TdsReader
        Private ReadOnly _b As Byte()
        Private _pos As Integer

        ''' <summary>Types of columns that are not null (no length before the value): the nullable type and size they stand for.</summary>
        Public Shared ReadOnly FixedTypes As New Dictionary(Of Integer, Tuple(Of Integer, Integer)) From {
            {&H30, Tuple.Create(&H26, 1)}, {&H34, Tuple.Create(&H26, 2)}, {&H38, Tuple.Create(&H26, 4)}, {&H7F, Tuple.Create(&H26, 8)},
            {&H3B, Tuple.Create(&H6D, 4)}, {&H3E, Tuple.Create(&H6D, 8)}, {&H32, Tuple.Create(&H68, 1)},
            {&H3A, Tuple.Create(&H6F, 4)}, {&H3D, Tuple.Create(&H6F, 8)}}

        Public Sub New(b As Byte())
            _b = b
        End Sub

        Private Function Take(n As Integer) As Integer
            If _pos + n > _b.Length Then Throw New InvalidOperationException("The bulk load ends early.")
            _pos += n
            Return _pos - n
        End Function
        Public Sub Skip(n As Integer)
            Take(n)
        End Sub
        Public Function Byte1() As Integer
            Return _b(Take(1))
        End Function
        Public Function UInt16() As Integer
            Return BitConverter.ToUInt16(_b, Take(2))
        End Function
        Public Function BVarChar() As String
            Dim n = Byte1()
            Return Encoding.Unicode.GetString(_b, Take(n * 2), n * 2)
        End Function
        Private Function Bytes(n As Integer) As Byte()
            Dim r(n - 1) As Byte
            Buffer.BlockCopy(_b, Take(n), r, 0, n)
            Return r
        End Function

        ''' <summary>
        ''' One column value: NVARCHAR (PLP when its length is max), VARBINARY, INTN, FLTN, BITN, DATETIMN,
        ''' or one of their not-null forms (length -1).
        ''' </summary>
        Public Function Value(type As Integer, length As Integer) As Object
            Select Case type
                Case &HE7, &HA5
                    Dim data As Byte()
                    If length = &HFFFF Then
                        ' Partially length-prefixed: total length (all ones for NULL), then chunks up to an empty one.
                        If BitConverter.ToUInt64(_b, Take(8)) = ULong.MaxValue Then Return DBNull.Value
                        Dim ms As New IO.MemoryStream
                        Do
                            Dim chunk = CInt(BitConverter.ToUInt32(_b, Take(4)))
                            If chunk = 0 Then Exit Do
                            ms.Write(_b, Take(chunk), chunk)
                        Loop
                        data = ms.ToArray
                    Else
                        Dim n = UInt16()
                        If n = &HFFFF Then Return DBNull.Value
                        data = Bytes(n)
                    End If
                    Return If(type = &HE7, CObj(Encoding.Unicode.GetString(data)), data)
            End Select
            Dim size As Integer
            If length < 0 Then
                size = FixedTypes(type).Item2 : type = FixedTypes(type).Item1
            Else
                size = Byte1()
                If size = 0 Then Return DBNull.Value
            End If
            Dim at = Take(size)
            Select Case type
                Case &H26
                    Select Case size
                        Case 1 : Return CInt(_b(at))
                        Case 2 : Return CInt(BitConverter.ToInt16(_b, at))
                        Case 4 : Return BitConverter.ToInt32(_b, at)
                        Case Else : Return BitConverter.ToInt64(_b, at)
                    End Select
                Case &H6D
                    Return If(size = 4, CDbl(BitConverter.ToSingle(_b, at)), BitConverter.ToDouble(_b, at))
                Case &H68
                    Return _b(at) <> 0
                Case Else
                    ' DATETIME: days since 1900-01-01 and three-hundredths of a second; SMALLDATETIME: days and minutes.
                    Dim day0 As New Date(1900, 1, 1)
                    If size = 4 Then Return day0.AddDays(BitConverter.ToUInt16(_b, at)).AddMinutes(BitConverter.ToUInt16(_b, at + 2))
                    Return day0.AddDays(BitConverter.ToInt32(_b, at)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(_b, at + 4) / 0.3))
            End Select
        End Function
    End Class

End Namespace
