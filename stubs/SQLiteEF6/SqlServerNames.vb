' Part of the SQL Server LocalDB stand-in (see SQLiteDbConfiguration.vb): SQL Server names that SQLite
' cannot parse. SQL Server qualifies a table with its schema and database (dbo.X, [db].[dbo].[X],
' db..X); SQLite knows one schema per file. Used by the Entity Framework configuration for the
' program's own SQL and by the SQL Server stand-in (stubs/TdsServer) for every batch.
Imports System.Data.SQLite
Imports System.Text

Namespace P2ASQLite

    Public NotInheritable Class SqlServerNames

        ''' <summary>
        ''' Schema- or database-qualified table names (DriverStuff.Grammar, dbo.X, [db].[dbo].[X], db..X)
        ''' become the table name when that table exists; N'…' literals become '…'. Literals, quoted
        ''' text and comments are left as they are.
        ''' </summary>
        Public Shared Function Rewrite(sql As String, tables As HashSet(Of String)) As String
            Dim sb As New StringBuilder(sql.Length)
            Dim i = 0
            While i < sql.Length
                Dim c = sql(i)
                If c = "'"c Then
                    Dim j = EndOfQuoted(sql, i, "'"c)
                    sb.Append(sql, i, j - i) : i = j
                ElseIf c = "-"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "-"c Then
                    Dim j = sql.IndexOf(ControlChars.Lf, i) : If j < 0 Then j = sql.Length
                    sb.Append(sql, i, j - i) : i = j
                ElseIf c = "/"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "*"c Then
                    Dim j = sql.IndexOf("*/", i + 2, StringComparison.Ordinal) : j = If(j < 0, sql.Length, j + 2)
                    sb.Append(sql, i, j - i) : i = j
                ElseIf (c = "N"c OrElse c = "n"c) AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "'"c AndAlso (i = 0 OrElse Not IsWordChar(sql(i - 1))) Then
                    i += 1 ' N'text' → 'text'
                ElseIf c = "["c OrElse c = """"c OrElse IsWordChar(c) Then
                    ' A name of one or more parts joined by dots.
                    Dim parts As New List(Of String)
                    Dim start = i
                    Do
                        Dim j = If(i < sql.Length, EndOfName(sql, i), i)
                        parts.Add(sql.Substring(i, j - i))
                        i = j
                        If i < sql.Length AndAlso sql(i) = "."c Then i += 1 Else Exit Do
                    Loop
                    Dim last = parts(parts.Count - 1)
                    If parts.Count >= 2 AndAlso tables.Contains(Unquote(last)) AndAlso
                       (parts.Count >= 3 OrElse Not tables.Contains(Unquote(parts(0)))) Then
                        sb.Append(last)
                    Else
                        sb.Append(sql, start, i - start)
                    End If
                Else
                    sb.Append(c) : i += 1
                End If
            End While
            Return sb.ToString
        End Function

        ''' <summary>The tables and views of a SQLite database.</summary>
        Public Shared Function TableNames(cn As SQLiteConnection) As HashSet(Of String)
            Dim names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Using cmd = cn.CreateCommand()
                cmd.CommandText = "SELECT name FROM sqlite_master WHERE type IN ('table','view')"
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        names.Add(r.GetString(0))
                    End While
                End Using
            End Using
            Return names
        End Function

        Private Shared Function IsWordChar(c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "#"c OrElse c = "$"c
        End Function

        Private Shared Function EndOfQuoted(sql As String, i As Integer, close As Char) As Integer
            Dim j = i + 1
            While j < sql.Length
                If sql(j) = close Then
                    If j + 1 < sql.Length AndAlso sql(j + 1) = close Then j += 2 : Continue While
                    Return j + 1
                End If
                j += 1
            End While
            Return sql.Length
        End Function

        ''' <summary>The end of one name part: [x], "x", a word, or nothing (as in db..table).</summary>
        Private Shared Function EndOfName(sql As String, i As Integer) As Integer
            If sql(i) = "["c Then Return EndOfQuoted(sql, i, "]"c)
            If sql(i) = """"c Then Return EndOfQuoted(sql, i, """"c)
            Dim j = i
            While j < sql.Length AndAlso IsWordChar(sql(j))
                j += 1
            End While
            Return j
        End Function

        Public Shared Function Unquote(part As String) As String
            If part.Length >= 2 AndAlso (part(0) = "["c OrElse part(0) = """"c) Then Return part.Substring(1, part.Length - 2)
            Return part
        End Function
    End Class

End Namespace
