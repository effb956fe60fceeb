Imports System.Globalization
Imports System.IO

Public Class LoggerTests

    ' The logger's first entry is written to its file under a culture whose date and time carry
    ' slashes and colons.
    <Fact>
    Public Sub LoggerWritesItsFirstEntryUnderAnyCulture()
        Dim dir = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
            Dim log As New Global.A.AppLogger(Path.Combine(dir, "P2ALog"), "info")
            Dim file = Directory.GetFiles(dir).Single
            Assert.Contains("Klasse logger startet", IO.File.ReadAllText(file))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
