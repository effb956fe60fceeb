' Part of the SQL Server stand-in (see TdsServer.vb): writes TDS tokens (ENVCHANGE, LOGINACK,
' COLMETADATA, ROW, ERROR, DONE) for the column types the program reads: NVARCHAR(MAX), INT, BIGINT,
' FLOAT, BIT and DATETIME (and VARBINARY, which the bulk copy's collation query returns).
Imports System.Data.SQLite
Imports System.IO
Imports System.Text

Namespace P2ATds

    Friend Enum ColKind
        NVarChar
        Int
        BigInt
        Float
        Bit
        DateTime
        VarBinary
    End Enum

    ''' <summary>One SQLite result read whole, with the SQL Server type chosen for each column.</summary>
    Friend Class ResultSet
        Public Names As New List(Of String)
        Public Kinds As New List(Of ColKind)
        Public Rows As New List(Of Object())
        ''' <summary>COLMETADATA flags of each column (nullable when not given).</summary>
        Public Flags As New List(Of Integer)

        Public Shared Function Read(rdr As SQLiteDataReader) As ResultSet
            Dim rs As New ResultSet
            Dim declared As New List(Of String)
            For i = 0 To rdr.FieldCount - 1
                rs.Names.Add(rdr.GetName(i))
                Dim t As String = ""
                Try
                    t = If(rdr.GetDataTypeName(i), "")
                Catch ex As Exception
                End Try
                declared.Add(t.ToUpperInvariant)
            Next
            While rdr.Read()
                Dim values(rdr.FieldCount - 1) As Object
                For i = 0 To rdr.FieldCount - 1
                    Try
                        values(i) = rdr.GetValue(i)
                    Catch ex As Exception
                        ' A value SQLite stores in another form than the column's declared type.
                        values(i) = rdr.GetString(i)
                    End Try
                Next
                rs.Rows.Add(values)
            End While
            For i = 0 To rs.Names.Count - 1
                Dim col = i
                rs.Kinds.Add(KindOf(declared(col), rs.Rows.Select(Function(r) r(col))))
            Next
            Return rs
        End Function

        Friend Shared Function KindOf(declared As String, values As IEnumerable(Of Object)) As ColKind
            Dim k As ColKind
            If declared.Contains("BIGINT") Then
                k = ColKind.BigInt
            ElseIf declared.Contains("INT") Then
                k = ColKind.Int
            ElseIf declared = "BIT" OrElse declared.Contains("BOOL") Then
                k = ColKind.Bit
            ElseIf {"REAL", "FLOA", "DOUB", "DEC", "NUMERIC", "MONEY"}.Any(Function(s) declared.Contains(s)) Then
                k = ColKind.Float
            ElseIf declared.Contains("DATE") OrElse declared.Contains("TIME") Then
                k = ColKind.DateTime
            ElseIf declared.Contains("CHAR") OrElse declared.Contains("TEXT") OrElse declared.Contains("CLOB") OrElse declared.Contains("XML") Then
                k = ColKind.NVarChar
            Else
                ' An expression (COUNT(*), MAX(Id) …): the type of its values.
                Dim v = values.FirstOrDefault(Function(x) x IsNot Nothing AndAlso Not TypeOf x Is DBNull)
                If TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then
                    k = ColKind.Int
                ElseIf TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then
                    k = ColKind.Float
                ElseIf TypeOf v Is Boolean Then
                    k = ColKind.Bit
                ElseIf TypeOf v Is Date Then
                    k = ColKind.DateTime
                Else
                    k = ColKind.NVarChar
                End If
            End If
            If k = ColKind.Int AndAlso values.Any(Function(x) Not IsInt32(x)) Then k = ColKind.BigInt
            Return k
        End Function

        Private Shared Function IsInt32(x As Object) As Boolean
            If x Is Nothing OrElse TypeOf x Is DBNull OrElse Not TypeOf x Is Long Then Return True
            Dim l = CLng(x)
            Return l >= Integer.MinValue AndAlso l <= Integer.MaxValue
        End Function
    End Class

    Friend Class TdsWriter
        Private ReadOnly _ms As New MemoryStream
        ' SQL_Latin1_General_CP1_CI_AS
        Friend Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
        Friend Const FlagNullable As Integer = &H1, FlagIdentity As Integer = &H10

        Public Function ToArray() As Byte()
            Return _ms.ToArray()
        End Function

        Public Sub Byte1(b As Integer)
            _ms.WriteByte(CByte(b And &HFF))
        End Sub
        Public Sub Bytes(b As Byte(), Optional offset As Integer = 0, Optional count As Integer = -1)
            _ms.Write(b, offset, If(count < 0, b.Length - offset, count))
        End Sub
        Public Sub UInt16(v As Integer)
            Byte1(v) : Byte1(v >> 8)
        End Sub
        Public Sub UInt16BE(v As Integer)
            Byte1(v >> 8) : Byte1(v)
        End Sub
        Public Sub Int32(v As Integer)
            Bytes(BitConverter.GetBytes(v))
        End Sub
        Public Sub Int64(v As Long)
            Bytes(BitConverter.GetBytes(v))
        End Sub
        Public Sub BVarChar(s As String)
            Byte1(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
        End Sub
        Public Sub USVarChar(s As String)
            UInt16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
        End Sub

        ''' <summary>ENVCHANGE with text values: 1 database, 2 language, 4 packet size.</summary>
        Public Sub EnvChangeText(type As Integer, newValue As String, oldValue As String)
            Byte1(&HE3)
            UInt16(1 + 1 + newValue.Length * 2 + 1 + oldValue.Length * 2)
            Byte1(type) : BVarChar(newValue) : BVarChar(oldValue)
        End Sub

        Public Sub EnvChangeCollation()
            Byte1(&HE3) : UInt16(1 + 1 + 5 + 1)
            Byte1(7) : Byte1(5) : Bytes(Collation) : Byte1(0)
        End Sub

        Public Sub LoginAck(tdsVersion As UInteger, progName As String, major As Integer, minor As Integer, build As Integer)
            Byte1(&HAD)
            UInt16(1 + 4 + 1 + progName.Length * 2 + 4)
            Byte1(1)
            ' The TDS version goes high byte first.
            Byte1(CInt(tdsVersion >> 24)) : Byte1(CInt((tdsVersion >> 16) And &HFF)) : Byte1(CInt((tdsVersion >> 8) And &HFF)) : Byte1(CInt(tdsVersion And &HFF))
            BVarChar(progName)
            Byte1(major) : Byte1(minor) : UInt16BE(build)
        End Sub

        ''' <summary>DONE: status 0x01 more, 0x02 error, 0x10 row count valid, 0x20 attention acknowledged.</summary>
        Public Sub Done(status As Integer, curCmd As Integer, rowCount As Long)
            Byte1(&HFD) : UInt16(status) : UInt16(curCmd) : Int64(rowCount)
        End Sub

        Public Sub ErrorToken(number As Integer, state As Byte, cls As Byte, message As String, server As String)
            Byte1(&HAA)
            UInt16(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4)
            Int32(number) : Byte1(state) : Byte1(cls)
            ' The line number is always 1 and the procedure name empty, unlike SQL Server, which
            ' gives the line of the batch where the error arose.
            USVarChar(message) : BVarChar(server) : BVarChar("") : Int32(1)
        End Sub

        Public Sub ColMetadata(rs As ResultSet)
            Byte1(&H81) : UInt16(rs.Names.Count)
            For i = 0 To rs.Names.Count - 1
                Int32(0)        ' user type
                ' A column with no entry in Flags is always marked nullable, unlike SQL Server,
                ' which marks NOT NULL columns as not nullable.
                UInt16(If(i < rs.Flags.Count, rs.Flags(i), FlagNullable))
                Select Case rs.Kinds(i)
                    Case ColKind.NVarChar : Byte1(&HE7) : UInt16(&HFFFF) : Bytes(Collation)
                    Case ColKind.Int : Byte1(&H26) : Byte1(4)
                    Case ColKind.BigInt : Byte1(&H26) : Byte1(8)
                    Case ColKind.Float : Byte1(&H6D) : Byte1(8)
                    Case ColKind.Bit : Byte1(&H68) : Byte1(1)
                    Case ColKind.DateTime : Byte1(&H6F) : Byte1(8)
                    Case ColKind.VarBinary : Byte1(&HA5) : UInt16(8000)
                End Select
                BVarChar(rs.Names(i))
            Next
        End Sub

        Public Sub Row(rs As ResultSet, values As Object())
            Byte1(&HD1)
            For i = 0 To values.Length - 1
                Dim v = values(i)
                Dim isNull = v Is Nothing OrElse TypeOf v Is DBNull
                Select Case rs.Kinds(i)
                    Case ColKind.VarBinary
                        If isNull Then UInt16(&HFFFF) Else UInt16(CType(v, Byte()).Length) : Bytes(CType(v, Byte()))
                    Case ColKind.NVarChar
                        If isNull Then
                            Int64(-1L)
                        Else
                            Dim b = Encoding.Unicode.GetBytes(TextOf(v))
                            Int64(b.Length)
                            If b.Length > 0 Then Int32(b.Length) : Bytes(b)
                            Int32(0)
                        End If
                    Case ColKind.Int
                        Dim n = ConvertOrNull(v, Function(x) Convert.ToInt32(x))
                        If n Is Nothing Then Byte1(0) Else Byte1(4) : Int32(CInt(n))
                    Case ColKind.BigInt
                        Dim n = ConvertOrNull(v, Function(x) Convert.ToInt64(x))
                        If n Is Nothing Then Byte1(0) Else Byte1(8) : Int64(CLng(n))
                    Case ColKind.Float
                        Dim n = ConvertOrNull(v, Function(x) Convert.ToDouble(x, Globalization.CultureInfo.InvariantCulture))
                        If n Is Nothing Then Byte1(0) Else Byte1(8) : Bytes(BitConverter.GetBytes(CDbl(n)))
                    Case ColKind.Bit
                        Dim n = ConvertOrNull(v, Function(x) Convert.ToBoolean(x, Globalization.CultureInfo.InvariantCulture))
                        If n Is Nothing Then Byte1(0) Else Byte1(1) : Byte1(If(CBool(n), 1, 0))
                    Case ColKind.DateTime
                        Dim n = ConvertOrNull(v, Function(x) Convert.ToDateTime(x, Globalization.CultureInfo.InvariantCulture))
                        If n Is Nothing Then
                            Byte1(0)
                        Else
                            ' Days since 1900-01-01 and three-hundredths of a second since midnight.
                            Dim d = CDate(n)
                            Byte1(8)
                            Int32(CInt((d.Date - New Date(1900, 1, 1)).TotalDays))
                            ' A time within the last half tick of the day, such as 23:59:59.999,
                            ' gives 86399999 × 0.3 = 25919999.7, rounded to 25920000, a full day,
                            ' with the day count unchanged, unlike SQL Server, which rounds such a
                            ' time to midnight of the next day.
                            Int32(CInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
                        End If
                End Select
            Next
        End Sub

        Private Shared Function TextOf(v As Object) As String
            If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
            If TypeOf v Is Date Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture)
            Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Shared Function ConvertOrNull(v As Object, conv As Func(Of Object, Object)) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
            Try
                Return conv(v)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
    End Class

End Namespace
