Imports System.Reflection
Imports P2A2021

Public Class SettingsRoundTripTests

    ' Settings changed in the running program (settings window, hotkey dialog, On Top, the window's
    ' size, place and splitters, saved when it closes) come back when the program starts again on
    ' the same settings file. The hotkey dialog opened again and Set with no key pressed keeps the key.
    <Fact>
    Public Sub SettingsComeBackAfterARestart()
        RunWithin(90,
            Sub()
                Dim kept = (From a In gAppDataMgr.AppSettings Select New AppSetting With {.Name = a.Name, .Value = a.Value}).ToList
                Dim stay = gStayCenteredOnZoom
                Dim units = gUnitsOfMeasure
                Try
                    Using main As New frmP2AMain
                        Using cfg = OpenSettingsWindow(main)
                            gEliminateProgramClosingWarning = True
                            cfg.chkStayCenteredWhenZooming.Checked = Not stay
                            cfg.cbUnitsOfMeasure.SelectedIndex = 1
                            Raise(cfg.cbUnitsOfMeasure, "OnSelectionChangeCommitted", EventArgs.Empty)
                        End Using
                        ' Ctrl+F8 typed into the hotkey dialog for the mini key.
                        Using hk As New frmHotKeySet With {.TargetName = "MiniKey"}
                            hk.Show()
                            Raise(hk.txtKeyCode, "OnKeyDown", New KeyEventArgs(Keys.F8 Or Keys.Control))
                            Assert.Equal("Right F8", hk.txtKeyCode.Text)
                            hk.btnSet.PerformClick()
                        End Using
                        Using hk As New frmHotKeySet With {.TargetName = "MiniKey"}
                            hk.Show()
                            hk.btnSet.PerformClick()
                        End Using
                        main.btnOnTop.PerformClick()
                        main.Bounds = New Drawing.Rectangle(30, 20, 1000, 700)
                        Application.DoEvents()
                        main.splitMain.SplitterDistance = 600
                        main.splitBottom.SplitterDistance = 680
                        main.Close()
                    End Using

                    ' The restart: the settings file is read again and a new main window starts up.
                    gAppDataMgr = New AppDataMgr("AppData")
                    Using main As New frmP2AMain
                        main.Show()
                        Application.DoEvents()
                        Assert.Equal(Not stay, gStayCenteredOnZoom)
                        Assert.Equal(1, CInt(gUnitsOfMeasure))
                        Assert.True(main.TopMost)
                        Assert.Equal(Keys.F8, gMiniKeyCode)
                        Assert.Equal(P2A2021.ModifierKeys.Control, gMiniKeyMod)
                        Assert.Equal(New Drawing.Rectangle(30, 20, 1000, 700), main.Bounds)
                        Assert.Equal(600, main.splitMain.SplitterDistance)
                        Assert.Equal(680, main.splitBottom.SplitterDistance)
                    End Using
                Finally
                    gAppDataMgr.AppSettings = kept
                    gAppDataMgr.SaveAppSettings()
                    gStayCenteredOnZoom = stay
                    gUnitsOfMeasure = units
                    gMiniKey.ClearHotKeyRegistrations()
                    If gSim IsNot Nothing Then gSim.ShutDown()
                    gSim = Nothing
                End Try
            End Sub)
    End Sub

    ' "New conversation file each start" and the go-around distance set in the settings window are
    ' what the start-up reads when the program starts again on the same settings file.
    <Fact>
    Public Sub ConversationFileAndGoAroundDistanceComeBack()
        RunWithin(60,
            Sub()
                Dim kept = (From a In gAppDataMgr.AppSettings Select New AppSetting With {.Name = a.Name, .Value = a.Value}).ToList
                Dim goAround = gGoAroundDistance
                Try
                    Using main As New frmP2AMain, cfg = OpenSettingsWindow(main)
                        cfg.chkConversationFileNewOnStartup.Checked = True
                        cfg.numGoAroundDistance.Value = 3000
                        Raise(cfg.numGoAroundDistance, "OnValidated", EventArgs.Empty)
                    End Using
                    gConversationFileNewOnStartup = False
                    gGoAroundDistance = 0

                    gAppDataMgr = New AppDataMgr("AppData")
                    Using main As New frmP2AMain
                        main.Show()
                        Application.DoEvents()
                        Assert.True(gConversationFileNewOnStartup)
                        Assert.Equal(3000.0, gGoAroundDistance)
                    End Using
                Finally
                    gAppDataMgr.AppSettings = kept
                    gAppDataMgr.SaveAppSettings()
                    gConversationFileNewOnStartup = False
                    gGoAroundDistance = goAround
                    If gSim IsNot Nothing Then gSim.ShutDown()
                    gSim = Nothing
                End Try
            End Sub)
    End Sub

    ' A settings file of an earlier release holds only the one setting that ignores both the
    ' battery and the avionics switch, as true: the start keeps both switches ignored.
    <Fact>
    Public Sub EarlierReleasesSwitchSettingIsKept()
        RunWithin(60,
            Sub()
                Dim kept = (From a In gAppDataMgr.AppSettings Select New AppSetting With {.Name = a.Name, .Value = a.Value}).ToList
                Dim battery = gIgnoreBatterySwitch, avionics = gIgnoreAvionicsSwitch
                Try
                    gAppDataMgr.AppSettings.RemoveAll(Function(a) a.Name = acab("81bbba42-1a31-4d13-bc85-6fbecd9f781d") OrElse a.Name = acab("7c704d7a-7b5c-41e4-880d-7822eff4a1d1"))
                    gAppDataMgr.SetBooleanValue(acab("edd7021e-5928-4c01-9ba4-780641e295ab"), True)
                    Using main As New frmP2AMain
                        main.Show()
                        Application.DoEvents()
                        Assert.True(gIgnoreBatterySwitch)
                        Assert.True(gIgnoreAvionicsSwitch)
                    End Using
                Finally
                    gAppDataMgr.AppSettings = kept
                    gAppDataMgr.SaveAppSettings()
                    gIgnoreBatterySwitch = battery
                    gIgnoreAvionicsSwitch = avionics
                    If gSim IsNot Nothing Then gSim.ShutDown()
                    gSim = Nothing
                End Try
            End Sub)
    End Sub

    ' A hotkey set for Say It fires on its first press as mono delivers it (the "was down" bit of
    ' lParam set), once while the key is held, and again on the next press.
    <Fact>
    Public Sub HotKeyFiresOnItsFirstPress()
        RunWithin(30,
            Sub()
                Dim xplat = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUI")
                Dim msgType = GetType(Form).Assembly.GetType("System.Windows.Forms.Msg")
                Dim post = xplat.GetMethod("PostMessage", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, {GetType(IntPtr), msgType, GetType(IntPtr), GetType(IntPtr)}, Nothing)
                Dim presses As Integer
                gSim = New P2ASimulatorFSUIPC
                gSayItHotKeyEnabled = True
                AddHandler gSim.SayItButtonPressed, Sub(s, e) presses += 1
                gSim.InitSayItKey(Keys.F10, 0)
                Try
                    Using f As New Form
                        Dim typing As New Timer With {.Interval = 200}
                        AddHandler typing.Tick,
                            Sub()
                                typing.Stop()
                                ' Down, held (a repeat), up; down, up. WM_KEYDOWN = &H100, WM_KEYUP = &H101.
                                For Each m In {&H100, &H100, &H101, &H100, &H101}
                                    Dim lParam = If(m = &H100, &H40000001, &HC0000001)
                                    post.Invoke(Nothing, {f.Handle, [Enum].ToObject(msgType, m), New IntPtr(Keys.F10), New IntPtr(lParam)})
                                Next
                                f.BeginInvoke(New Action(AddressOf f.Close))
                            End Sub
                        typing.Start()
                        f.ShowDialog()
                    End Using
                    Assert.Equal(2, presses)
                Finally
                    gSim.DeactivateSayItKey()
                    gSayItHotKeyEnabled = False
                    gSim = Nothing
                End Try
            End Sub)
    End Sub

    ' The first site saved, with no folder for the saved sites' file yet, is saved and read again.
    <Fact>
    Public Sub FirstSavedSiteCreatesItsFolder()
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())
        Try
            Dim mgr As New URLManager
            GetType(URLManager).GetField("FileName", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(mgr, IO.Path.Combine(folder, "LessonManager.xml"))
            mgr.AddURL(New URLObject With {.Name = "Charts", .URL = "http://charts.example/"})
            mgr.Save()
            mgr.DeleteURL(mgr.GetURLByName("Charts"))
            mgr.Load()
            Assert.NotNull(mgr.GetURLByName("Charts"))
        Finally
            If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
        End Try
    End Sub
End Class
