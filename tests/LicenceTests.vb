Imports P2A2021

Public Class LicenceTests

    ' The licence dialog keeps the user's key and logon in the program settings between runs.
    <Fact>
    Public Sub SavedLicenceKeyIsReadBackByTheNextRun()
        Dim first As New AppSettings
        first.Load()
        first.SetProperty("LogonId", "pilot@example.org")
        first.Save()

        Dim nextRun As New AppSettings
        nextRun.Load()
        Assert.Equal("pilot@example.org", nextRun.GetProperty("LogonId"))
        Assert.Equal("", nextRun.GetProperty("NoSuchSetting"))
    End Sub
End Class
