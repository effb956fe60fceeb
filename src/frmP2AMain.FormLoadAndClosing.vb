' Saves the main window's size, position, splitter distances and monitor when it closes, and on
' load detects the Windows version, runs start-up and simulator setup, wires global events and
' restores the bottom splitter. The closing routine prefers the saved-layout fields and falls back
' to the form's live values when a size or location was not captured. Load runs its steps in a
' fixed order inside one Try, so an exception is logged and every later step is skipped, while the
' cursor is reset regardless. The remaining handlers update the pause button, toggle and persist
' the copilot radio setting, and show or hide label pairs.
Imports Equin.ApplicationFramework
Imports System.Math
Imports System.Security.Permissions
Imports APTProcessedData
Imports Microsoft.VisualBasic.ControlChars


Imports SharpDX

Partial Public Class frmP2AMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saved-layout snapshot read by the closing routine; the sizes and extents are Objects, so the
    ''' comparisons and Max calls on them are late-bound.
    ''' </summary>
    Private mSavedHeight As Object
    Private mSavedWidth As Object
    Private mSavedExtent1 As Object
    Private mSavedExtent2 As Object
    Private mSavedLocation As Point
    Private mSavedLocation2 As Point
    Private mSavedValue1 As Integer
    Private mSavedValue2 As Integer

    Private Sub frmP2AMain_Closing()

        Dim s As Screen

        ' Splitter visibility is stored as "1" or "0" under the control's own name.
        gAppDataMgr.SetValue(NameOf(splitMain), IIf(splitMain.Visible, "1", "0"), True)

        ' Saved sizes are floored at 100 pixels, so a saved height of 80 is written as "100".
        ' The keys are those LoadFormSettings (frmP2AMain.ConversationAndFormSetup) reads back: the width under
        ' ParentFormLeft and the height under ParentFormTop.
        If mSavedHeight > 0 Then
            gAppDataMgr.SetValue(My.Resources.ParmData_ParentFormTop, CStr(Max(100, mSavedHeight)), True)
        Else
            gAppDataMgr.SetValue(My.Resources.ParmData_ParentFormTop, CStr(Max(100, Me.Height)), True)
        End If

        If mSavedWidth > 0 Then
            gAppDataMgr.SetValue(My.Resources.ParmData_ParentFormLeft, CStr(Max(100, mSavedWidth)), True)
        Else
            gAppDataMgr.SetValue(My.Resources.ParmData_ParentFormLeft, CStr(Max(100, Me.Width)), True)
        End If

        gAppDataMgr.SetValue(My.Resources.ParmData_MainSplitter, CStr(splitMain.SplitterDistance), True)

        ' With negative locations allowed, coordinates go out unchanged, so a form on a monitor
        ' left of the primary keeps X = -1200; otherwise each is clamped, saving that X as 0.
        If gAllowNegativeScreenLocations Then
            ' Point.IsEmpty is true only for (0,0), which is taken to mean no location was
            ' captured, so the live Location is written instead.
            If Not mSavedLocation.IsEmpty Then
                gAppDataMgr.SetValue(My.Resources.ParmData_ParentFormX, CStr(mSavedLocation.X), True)
                gAppDataMgr.SetValue(My.Resources.ParmData_ParentFormY, CStr(mSavedLocation.Y), True)
            Else
                gAppDataMgr.SetValue(My.Resources.ParmData_ParentFormX, CStr(Location.X), True)
                gAppDataMgr.SetValue(My.Resources.ParmData_ParentFormY, CStr(Location.Y), True)
            End If
            gAppDataMgr.SetValue(My.Resources.ParmData_MainX, CStr(mSavedLocation2.X), True)
            gAppDataMgr.SetValue(My.Resources.ParmData_MainY, CStr(mSavedLocation2.Y), True)
        Else
            If Not mSavedLocation.IsEmpty Then
                gAppDataMgr.SetValue(My.Resources.ParmData_ParentFormX, CStr(Max(0, mSavedLocation.X)), True)
                gAppDataMgr.SetValue(My.Resources.ParmData_ParentFormY, CStr(Max(0, mSavedLocation.Y)), True)
            Else
                gAppDataMgr.SetValue(My.Resources.ParmData_ParentFormX, CStr(Max(0, Location.X)), True)
                gAppDataMgr.SetValue(My.Resources.ParmData_ParentFormY, CStr(Max(0, Location.Y)), True)
                gAppDataMgr.SetValue(My.Resources.ParmData_MainX, CStr(Max(0, mSavedLocation2.X)), True)
                gAppDataMgr.SetValue(My.Resources.ParmData_MainY, CStr(Max(0, mSavedLocation2.Y)), True)
            End If
        End If

        ' The two extents get the same 100-pixel floor as the sizes, while the two saved integers
        ' are written unchanged.
        gAppDataMgr.SetValue(My.Resources.ParmData_ShrinkerBottom, CStr(Max(100, mSavedExtent1)), True)
        gAppDataMgr.SetValue(My.Resources.ParmData_ShrinkerLeft, CStr(Max(100, mSavedExtent2)), True)
        gAppDataMgr.SetValue(My.Resources.ParmData_MainX_BottomSplitterDist, CStr(mSavedValue1), True)
        gAppDataMgr.SetValue(My.Resources.ParmData_MainX_LeftRightSplitterDist, CStr(mSavedValue2), True)

        gAppDataMgr.SetValue(NameOf(splitSpeechAssistant), CStr(splitSpeechAssistant.SplitterDistance), True)

        ' Screen.FromControl returns the monitor holding the largest part of the form, and its
        ' device name is what gets stored.
        s = Screen.FromControl(Me)
        gAppDataMgr.SetValue(My.Resources.ParmData_FirstMonName, s.DeviceName, True)

    End Sub

    Private Sub frmP2AMain_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Try

            Dim osVer As Version = Environment.OSVersion.Version

            ' Only the minor number is tested once the major exceeds 5: version 6.2 sets
            ' gWin8Plus, 6.1 leaves it as it was, and nothing here sets it False.
            If osVer.Major > 5 Then
                Select Case osVer.Minor
                    Case Is > 1
                        gWin8Plus = True
                End Select
            End If

            ' Settings, navigation data and the window's own start (frmP2AMain.StartUpAndEvents.vb) come first:
            ' SetupSimConnect reads the X-Plane options they load.
            StartUp()

            Trace.WriteLine("Setting up sim")
            SetupSimConnect()
            Trace.WriteLine("SimConnect set up")

            'populate compass rose
            LoadCompass(1)

            Trace.WriteLine("Compass loaded")

            'sets the UDC data (air and class info that ties into the AIRLINES.DAT
            'as a means to interpret the class letter and the air identifier
            SetUpUDCData()

            Trace.WriteLine("Creating Callsigns")

            ' Call signs are generated only when the list is still empty, so a list already filled
            ' is kept.
            If gValidCallSigns.Count = 0 Then
                GenerateValidCallSigns()
            End If


            SetUpPTTPressedToneInfo()

            ' Global simulator and call-sign events and the mini keyboard's key presses are routed
            ' to this form's handlers.
            AddHandler modP2AEventGlobal.gSimPausedChanged, AddressOf SimPausedChanged
            AddHandler modP2AEventGlobal.gGPSFlightPlanChanged, AddressOf GPSFlightPlanChanged
            AddHandler modP2AEventGlobal.gCallSignChanged, AddressOf CallSignChanged

            AddHandler gMiniKey.KeyPressed, AddressOf gMiniKey_KeyPressed

            Dim intSplit As Integer

            ' The bottom splitter as the window's closing saved it (frmP2AMain_FormClosing).
            intSplit = CInt(Val(gAppDataMgr.GetValue(My.Resources.ParmData_ParentFormBottom, "")))

            If intSplit > 0 Then
                splitBottom.SplitterDistance = Max(intSplit, 620)
            End If

        Catch ex As Exception
            Trace.WriteLine("found error in frmP2AMain_Load")
            Trace.WriteLine(ex.ToString)

        Finally
            ' Runs whether or not setup failed, so the cursor never stays in a busy state after
            ' load.
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' The copilot-respond-to-radio key or joystick button switches the copilot's answering to the
    ''' radio, kept under the key the start-up reads it with (GetDBSettings); an open settings window's
    ''' box follows it (frmConfig.CopilotRespondToRadioBtn).
    ''' </summary>
    Private Sub OnCopilotRespondToRadioButtonPressed(sender As Object, e As EventArgs)
        gCopilotRespondsToRadio = Not gCopilotRespondsToRadio
        ' The flag is flipped first and then persisted, so the stored value always matches the new
        ' state.
        gAppDataMgr.SetBooleanValue(acab("577a3d08-6bfc-45aa-8c7a-7ee14a72e2bc"), gCopilotRespondsToRadio, True)
    End Sub

    Private Sub SimPausedChanged(paused As Boolean)

        ' Raised through the gSimPausedChanged handler attached at load; lime marks the paused
        ' state, white the running one.
        If paused Then
            btnPause.ForeColor = Color.Lime

            btnPause.Text = "Sim Paused"
        Else
            btnPause.ForeColor = Color.White

            btnPause.Text = "Sim Running"
        End If

    End Sub

    Private Sub ShowHideAssignedFreq(visible As Boolean)
        ' The value label and its title change together, so neither is ever shown without the
        ' other.
        lblAssignedFreq.Visible = visible
        lblAssignedFreqTitle.Visible = visible
    End Sub

    Private Sub ShowHideAssignedSTARowAPPR(visible As Boolean)
        ' Approach and STAR assignments are shown or hidden as one group of four labels.
        lblAssgnAPPR.Visible = visible
        lblAssgnAPPRTitle.Visible = visible
        lblAssgnSTAR.Visible = visible
        lblAssgnSTARTitle.Visible = visible
    End Sub

End Class
