' Part of the SQL Server stand-in (see TdsServer.vb): SQLite's errors told as SQL Server tells them.
' (The SQL Server names SQLite cannot parse are rewritten by P2ASQLite.SqlServerNames, shared with
' the Entity Framework stand-in.)
Imports System.Data.SQLite
Imports System.Text.RegularExpressions

Namespace P2ATds

    Friend NotInheritable Class SqlErrors
        ''' <summary>SQL Server's error number and message for a SQLite error (50000 and the message for others).</summary>
        Public Shared Function FromException(ex As Exception) As Tuple(Of Integer, String)
            If Not TypeOf ex Is SQLiteException Then Return Tuple.Create(50000, ex.Message)
            Dim lines = ex.Message.Split({ControlChars.CrLf, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Dim msg = lines(lines.Length - 1).Trim
            Dim m = Regex.Match(msg, "^no such table: (.+)$")
            If m.Success Then Return Tuple.Create(208, "Invalid object name '" & m.Groups(1).Value & "'.")
            m = Regex.Match(msg, "^no such column: (.+)$")
            If m.Success Then Return Tuple.Create(207, "Invalid column name '" & m.Groups(1).Value & "'.")
            m = Regex.Match(msg, "^near ""(.*)"": syntax error$")
            If m.Success Then Return Tuple.Create(102, "Incorrect syntax near '" & m.Groups(1).Value & "'.")
            m = Regex.Match(msg, "^UNIQUE constraint failed: (.+)$")
            If m.Success Then Return Tuple.Create(2627, "Violation of UNIQUE KEY constraint. Cannot insert duplicate key (" & m.Groups(1).Value & ").")
            Return Tuple.Create(50000, msg)
        End Function
    End Class

End Namespace
