Partial Public Module modP2ADataGlobal

    ''' <summary>
    ''' Root folder of the simulator whose scenery is being imported (set from the maintenance
    ''' window's simulator folder boxes before an import).
    ''' </summary>
    Public gAppPath As String

    ''' <summary>
    ''' Settings keys of a window are built as gAppDataMgrSubKeyApp, gQSep, the window name, gQSep
    ''' and the setting name, e.g. "App\TaxiwayGateMnt\MapSelection".
    ''' </summary>
    Public Const gAppDataMgrSubKeyApp As String = "App"
    Public Const gQSep As String = "\"

    ''' <summary>
    ''' Tile cache folder of the street map provider; empty leaves the provider's own default.
    ''' </summary>
    Public gMapCacheDirO As String = ""

    ''' <summary>
    ''' Waypoints CreateFPRoute takes out of the route it builds (emptied when it starts).
    ''' </summary>
    Public gVerticalSpeedSIDSTAR As New List(Of FPWpt)

    ' Waypoint identifiers and Via names of the approach and vector routes, as the flight plan,
    ' approach plan and GPS code spell them: top of descent "TOD" (GPS, ApproachPlan), "IAF"
    ' (ApproachPlan), "FAF" (FPWpt.IsFAF), the present position "PPOS" (ATCFlt) and the Via of
    ' vector waypoints "VectorTransition" (ApproachPlan).
    Public Const gTODIdent As String = "TOD"
    ' The bottom of descent, beside the top of descent, and the marker of the en-route part of a
    ' plan (InsertSIDPatternVectorIntoArrivalPlan keeps the waypoints reached via it).
    Public Const gBODIdent As String = "BOD"
    Public Const gGPSEnroute As String = "ENROUTE"
    Public Const gcIAF As String = "IAF"
    Public Const gcFAF As String = "FAF"
    Public Const gPPosWpt As String = "PPOS"
    Public Const gVector As String = "VectorTransition"

End Module
