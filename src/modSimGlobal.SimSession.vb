''' <summary>
''' Simulator session start and end (the F7 Connect button), the simulator names and the transponder
''' switch positions.
''' </summary>
Partial Public Module modSimGlobal

    ''' <summary>Port of the P2A XPLink plugin inside X-Plane.</summary>
    Private Const XPLinkPort As Integer = 48007

    ''' <summary>
    ''' Run once at start-up: when the pilot chose X-Plane's own traffic, creates the XPLink client
    ''' and notes whether the plugin answers.
    ''' </summary>
    Public Sub SetupSimConnect()
        gP2AXPLinkAvailable = False
        If Not gUseXP115Traffic Then Exit Sub
        Try
            gXPLink = New P2A_XPLink.XPLinkClient(gXPIPAddress, XPLinkPort)
            gXPLink.Init()
            gP2AXPLinkAvailable = gXPLink.Connected
        Catch ex As Exception
            Trace.WriteLine("XPLink set-up failed: " & ex.Message)
            gP2AXPLinkAvailable = False
        End Try
    End Sub

    ''' <summary>
    ''' Starts the session once gSim is connected: the user aircraft, its radios and the ATC listener
    ''' (with its grammar), then raises gSimConnected. False when the simulator is not connected.
    ''' </summary>
    Public Function StartSimSession() As Boolean
        If gSim Is Nothing OrElse Not gSim.IsConnected Then Return False

        gSimVersion = gSim.SimVersion
        gAcft = New simAcft
        gRadioStack = New simRadioStack

        gATCListener = New ATCListener
        Try
            gATCListener.Init()
        Catch ex As Exception
            ' Without speech recognition the session still runs (typed Say It, radios, map).
            Trace.WriteLine("ATC listener set-up failed: " & ex.Message)
        End Try

        gOnSimConnected()
        Return True
    End Function

    ''' <summary>
    ''' Ends the session: gSimDisconnected handlers run first (they still see gSim), then the
    ''' simulator link is closed and the traffic lists are emptied. gSim itself stays, disconnected.
    ''' </summary>
    Public Sub DisconnectFromSim()
        If gSim Is Nothing Then Exit Sub
        gOnSimDisconnected()
        gSim.ShutDown()
        OnSimDisconnected()
    End Sub

End Module

''' <summary>The simulator names gSimVersion and P2ASimulatorFSUIPC.SimVersion hold.</summary>
Public Module P2ASimVersions
    Public Const XP As String = "XP"
    Public Const MSFS2020 As String = "MSFS20"
    Public Const FSX As String = "FSX"
    Public Const P3D As String = "P3D"
End Module

''' <summary>Kept beside P2ASimVersions: the name MSFS reports as.</summary>
Public Module P2ASimVersionConstants
    Public Const MSFSVERSION As String = P2ASimVersions.MSFS2020
End Module

''' <summary>Transponder switch as FSUIPC reports it (offset &amp;H0B46).</summary>
Public Enum TransponderMode As Integer
    Off = 0
    Standby = 1
    Test = 2
    Active = 3
    Alt = 4
    Ground = 5
End Enum

''' <summary>Transponder switch with the four positions of MSFS and X-Plane.</summary>
Public Enum TransponderModeX As Integer
    Off = 0
    Standby = 1
    Active = 2
    Alt = 3
End Enum

''' <summary>Text values CreateDirectToFPL gives and looks for on flight-plan waypoints.</summary>
Public Module Literal
    ''' <summary>Name of the present-position waypoint a direct-to starts from.</summary>
    Public Const MAN_DIRECTION As String = "MAN DIRECTION"
    ''' <summary>Identifier of that waypoint (the one FltPlan removes as "DIRECT").</summary>
    Public Const Direct_____ As String = "DIRECT"
    ''' <summary>Start of the Via of STAR waypoints.</summary>
    Public Const STAR As String = "STAR"
End Module
