' Drives the settings window, opened from a main window through OpenSettingsWindow, and checks
' that changes made in its controls reach the program's global settings and the settings store.
' All three tests run under RunWithin's time limit, and the hot key test puts back the settings
' list and the globals it changed when it ends.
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
                ' Exceptions thrown on the UI thread while the window is built are collected here
                ' instead of going to the default handler.
                Dim onFault As Threading.ThreadExceptionEventHandler = Sub(s, e) faults.Add(e.Exception)
                AddHandler Application.ThreadException, onFault
                Using main As New frmP2AMain, frm = OpenSettingsWindow(main)
                    Assert.Equal(9, frm.TabControl1.TabPages.Count)
                    ' Removed right after the window has opened, so only faults raised while
                    ' opening it make the next assert fail.
                    RemoveHandler Application.ThreadException, onFault
                    Assert.Empty(faults)
                    Dim was = gStayCenteredOnZoom
                    Assert.Equal(was, frm.chkStayCenteredWhenZooming.Checked)

                    ' Only the checkbox changes, with no save step, so its own handler must update
                    ' both the global and the store; going from False to True, the store then
                    ' holds "True", the form CStr gives.
                    frm.chkStayCenteredWhenZooming.Checked = Not was

                    Assert.Equal(Not was, gStayCenteredOnZoom)
                    Assert.Equal(CStr(Not was), gAppDataMgr.GetValue("StayCenteredOnZoom"))
                End Using
            End Sub)
    End Sub

    ' A random voice added in the settings window (Add, its dialog's OK) is listed, its Test button
    ' speaks it and Delete takes it off the list.
    <Fact>
    Public Sub RandomVoiceIsListedTestedAndDeleted()
        RunWithin(60,
            Sub()
                Using main As New frmP2AMain, frm = OpenSettingsWindow(main)
                    frm.TabControl1.SelectedTab = frm.tabBtns
                    Application.DoEvents()
                    ' The Add click doesn't return until its dialog closes, so this timer, started
                    ' before the click, fills in the dialog and presses OK from within that wait.
                    Dim fill As New Timer With {.Interval = 300}
                    AddHandler fill.Tick,
                        Sub()
                            fill.Stop()
                            Dim dlg = Application.OpenForms.OfType(Of frmRandomVoiceEdit).Single
                            dlg.txtName.Text = "Bob"
                            dlg.cbVoiceName.SelectedIndex = 0
                            dlg.numVolume.Value = 80
                            dlg.btnOK.PerformClick()
                        End Sub
                    fill.Start()
                    frm.btnAddRandomVoice.PerformClick()

                    ' The list shows one entry for each voice in gATCVoices, so after OK its count
                    ' takes in Bob.
                    Assert.Equal(gATCVoices.Voices.Count, frm.cbRandomVoiceNames.Items.Count)
                    frm.cbRandomVoiceNames.SelectedIndex = frm.cbRandomVoiceNames.FindStringExact("Bob")
                    frm.btnTestRandomVoice.PerformClick()
                    Assert.True(TTS_Speaking)
                    HearOut()
                    frm.btnDeleteRandomVoice.PerformClick()
                    ' FindStringExact returns -1 once no item matches.
                    Assert.Equal(-1, frm.cbRandomVoiceNames.FindStringExact("Bob"))
                    Assert.DoesNotContain(gATCVoices.Voices, Function(v) v.Name = "Bob")
                End Using
            End Sub)
    End Sub

    ' A Say It hot key kept with Ctrl, as the hotkey dialog stores it (Ctrl as RButton), shows as
    ' Ctrl-F5 in the settings window.
    <Fact>
    Public Sub SayItHotKeyShowsItsModifier()
        RunWithin(30,
            Sub()
                ' The settings are copied into new AppSetting objects, so changes made during the
                ' test can't alter this snapshot, which Finally writes back and saves.
                Dim kept = (From a In gAppDataMgr.AppSettings Select New AppSetting With {.Name = a.Name, .Value = a.Value}).ToList
                Try
                    Using main As New frmP2AMain
                        main.Show()
                        Application.DoEvents()
                        gSayItKeyCode = Keys.F5
                        gSayItKeyMod = Keys.RButton
                        gSayItHotKeyEnabled = True
                        Using frm = OpenSettingsWindow(main)
                            Assert.Equal("Ctrl-F5", frm.LblSayItHotKey.Text)
                        End Using
                    End Using
                Finally
                    gAppDataMgr.AppSettings = kept
                    gAppDataMgr.SaveAppSettings()
                    ' The hot key globals are cleared so later tests start with no Say It key
                    ' enabled.
                    gSayItHotKeyEnabled = False
                    gSayItKeyCode = Keys.None
                    gSayItKeyMod = Keys.None
                    If gSim IsNot Nothing Then gSim.ShutDown()
                    gSim = Nothing
                End Try
            End Sub)
    End Sub
End Class
