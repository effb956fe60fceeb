Imports P2A2021
Namespace Global.A
Friend NotInheritable Class Logger
    Private Shared Function getLogHead(ByVal Msg2log As String) As String
        ' The file name includes the current date and time, with dashes in place of the slashes
        ' and colons that are not allowed in a file name, so a new file starts each second.
        Return (String.Format("[{0}]--- ({1:yyyy-MM-dd HH-mm-ss}) ", Msg2log, DateTime.Now))
    End Function
    ''' <summary>
    ''' Skriv en ny post til en log-fil
    ''' </summary>
    ''' <param name="Funktion">Funktion indeholder selve funktionen eller Form-navnet for hvor log-posten skrives fra</param>
    ''' <param name="LogList_index">Log-niveauet for posten.</param>
    ''' <param name="Msg2log">Den tekst, der skal logges.</param>
    ''' <param name="LogFileId">LogFileID er den første del af navnet på den log-fil, som denne post skal skrives til.</param>
    ''' <param name="LogHead">LogHead indgår i den sidste del af navnet på log-filen.</param>
    Public Shared Sub Log(ByVal Funktion As String, ByVal LogList_index As AppLogger.LogLevel, ByVal Msg2log As String, ByVal LogFileId As String, LogHead As String)

        Dim sb As New System.Text.StringBuilder
        sb.Append(DateTime.Now.ToShortDateString.ToString())
        ' Tilføj forskellige strenge her.
        sb.Append("___")
        sb.Append(DateTime.Now.ToLongTimeString.ToString())
        sb.Append(" | ")
        ' Padding aligns the columns. Longer values are not cut, so "Warning" takes 7 characters.
        sb.Append(LogList_index.ToString.PadRight(6, " "c))
        sb.Append(" | ")
        sb.Append(Funktion.PadRight(13, " "c))
        sb.Append(" | ")
        sb.Append(Msg2log)
        ' Append mode creates the file if it is missing. A relative name resolves against the
        ' current directory.
        Dim outFile As New IO.StreamWriter(LogFileId & "-" & getLogHead(LogHead), True)
        outFile.WriteLine(sb.ToString())
        outFile.Flush()
        outFile.Close()
    End Sub

End Class
End Namespace
