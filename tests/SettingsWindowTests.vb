Imports P2A2021

Public Class SettingsWindowTests

    ' The settings window opens with its tabs, shows the current settings, and a setting the
    ' pilot changes is kept in the program's settings.
    <Fact>
    Public Sub SettingsWindowShowsAndSavesASetting()
        RunWithin(30,
            Sub()
                gCallSign = New CallSign
                gCallSign.Load()
                Dim faults As New List(Of Exception)
                Dim onFault As Threading.ThreadExceptionEventHandler = Sub(s, e) faults.Add(e.Exception)
                AddHandler Application.ThreadException, onFault
                Using frm As New frmConfig
                    Assert.Equal(9, frm.TabControl1.TabPages.Count)
                    frm.Show()
                    Application.DoEvents()
                    RemoveHandler Application.ThreadException, onFault
                    Assert.Empty(faults)
                    Dim was = gStayCenteredOnZoom
                    Assert.Equal(was, frm.chkStayCenteredWhenZooming.Checked)

                    frm.chkStayCenteredWhenZooming.Checked = Not was

                    Assert.Equal(Not was, gStayCenteredOnZoom)
                    Assert.Equal(CStr(Not was), gAppDataMgr.GetValue("StayCenteredOnZoom"))
                End Using
            End Sub)
    End Sub
End Class
