Imports System.ServiceModel
Imports System.ServiceProcess
Imports System.Management
Imports GMap.NET
Imports Microsoft.Win32
Imports System.IO
Imports System.Environment
Imports System.Reflection

Partial Public Module modP2ADataGlobal
    Public gP2AVersionName As String = ""

    Public gDeactivateVisible As Boolean = False

    Public gApprTypePrecedence = {"ILS CAT-III", "ILS CAT-II", "GLS", "ILS", "RNAV", "LOC", _
                                  "NDB/DME", "VOR/DME", "NDB", "VOR"}
    Public Property Airlines As New SortableBindingList(Of Airline)
    Public Property UserDefinedCtlrs As New SortableBindingList(Of ATCController)

    Public gBuildingFPRoute As Boolean
    Public gImportingFlightPlan As Boolean
    Public gFilterGatesByType As Boolean
    Public gFilterGatesByAirline As Boolean
    Public gMFDisRemote As Boolean

    Public gAppDataMgr As New AppDataMgr("AppData")
    Public gChatterDataMgr As New AppDataMgr("ChatterData")

    Public gAllowedCourseDeviation As Single = 1.5
    Public gFlyFullRoute As Boolean
    Public gIFRPatternWidth As Single
    Public gTERPFolder As String
    Public gFlightPlanFolder As String

    Public gAIRACCycle As String
    Public gAIRACProvider As String
    Public gFLFormatString As String = "00"
    Public gAircraftType As AircraftType
    Public Property gAirlineCode As String
    Public gVFRPatternWidth As Single
    Public gVFRPatternSizeAdjustment As Integer = 100
    Public gDirectToPauseSeconds As Integer = 20
    Public gGoAroundDistance As Double = 1.0
    Public gCalcSafeEnRouteAltitudes As Boolean
    Public gOnlyDisplayAIRACDataAirports As Boolean
    Public gForceReadNonAiracAirports As Boolean
    Public gIgnoreBearingBasedAltitudes As Boolean = False
    Public gIgnoreAirwayAltitudeRestrictions As Boolean = True
    Public gIgnoreSIDAltitudeRestrictions As Boolean
    Public gFlightPlanLoading As Boolean
    Public gPrevFlightPlan As FltPlan
    Public gVFRSquawkCode As Integer = 1200
    Public gShowInlineGrammarHelp As Boolean = False
    Public gSilenceConnectTone As Boolean = False
    Public gMinimizeToTaskBar As Boolean
    Public gMinimizeBtnToTaskBar As Boolean
    Public gFPlnGS As Integer = 250
    Public gFPlnDescentRate As Integer = 1200
    Public gFPlnClimbRate As Integer = 2500
    Public gFPCruiseAlt As Integer = 18000
    Public gGPSFlightPlan As FltPlan
    Public gATCFlightPlan As FltPlan
    Public gGPSIPAddress As String
    Public gATCIPAddress As String
    Public gWin8Plus As Boolean = False
    Public gSelectedGate As Gate
    Public gExportClearedFltPln As Boolean
    Public gUseXPlane11Format As Boolean
    Public gP2AProvidesATIS As Boolean
    Public gDisplayNextATCWpt As Boolean
    Public gDestinationOnlyTaxiReadbacks As Boolean
    Public gEasyClearanceReadback As Boolean
    Public gInfoActsAsTower As Boolean
    Public gFSSActsAsTower As Boolean
    Public gLoadClearedFltPln As Boolean
    Public gXPlaneFltPlanPath As String
    Public gXPlane10FltPlanPath As String
    Public gXPlane11FltPlanPath As String
    Public gFSXFltPlanPath As String
    Public gP3DFltPlanPath As String
    Public gMSFSFltPlanPath As String
    Public gAerosoftFltPlanPath As String
    Public gFlightFactorFltPlanPath As String
    Public gGTNFltPlanPath As String
    Public gUFMCFltPlanPath As String
    Public gxFMCFltPlanPath As String
    Public gTextLineFltPlanPath As String
    Public gTFDiFltPlanPath As String
    Public gPMDGFltPlanPath As String
    Public gFFA320FltPlanPath As String
    Public gFFA320NAVFltPlanPath As String
    Public gFS9FltPlanPath As String
    Public gFlt1FltPlanPath As String
    Public giFlyFltPlanPath As String
    Public gOverwriteExistingExportFiles As Boolean
    Public gExportSIDSTARAppr As Boolean
    Public gConversationTextFileEnabled As Boolean
    Public gConversationFileNewOnStartup As Boolean
    Public gConversationTextFilePath As String
    Public gTERPSPDFFileFolderPath As String
    Public gLargeFont As Boolean = False
    Public gTaxiMntImportInProgress As Boolean
    Public gSaveLoadAirportFolder As String
    Public gLoadAirportBackupFilePath As String
    Public gXPlaneRootFolder As String
    Public gP3DRootFolder As String
    Public gMSFSRootFolder As String
    Public gFSXRootFolder As String
    Public gTaxiMntReopen As Boolean
    Public gTaxiMntAptCode As String
    Public gAltVar As Short
    Public gAltChgRate As Short
    Public gHdgVar As Short
    Public gHdgChgRate As Short
    Public gAltWarningInterval As Short
    Public gOffCourseWarningInterval As Short
    Public gHeadingWarningInterval As Short
    Public gClimbDescentWarningInterval As Integer = 5
    Public gMinEnrouteAGL As Integer = 3000
    Public gMinApproachAGL As Integer = 2000
    Public gVFRPatternAGL As Integer = 1000
    Public gIFRPatternAGL As Integer = 1500
    Public gFLTransitionAltitudeFt As Integer
    Public gStayCenteredOnZoom As Boolean
    Public gHidePanels As Boolean
    Public gForcePilotRunwaySelect As Boolean
    Public gForceDepRwy As Boolean
    Public gForceArrRwy As Boolean
    Public gMatchSIMRwy As Boolean
    Public Property gMinRunwayLengthFailed As Boolean
    Public Property gAcftMaxTailwindExceeded As Boolean
    Public Property gAcftMaxCrosswindExceeded As Boolean
    Public Property gAcftMaxTailwind As Integer
    Public Property gAcftMaxCrosswind As Integer
    Public Property gAcftMinTakeoffRwyLength As Integer
    Public Property gAcftMinLandingRwyLength As Integer
    Public Property gPrefRwyCrosswind As Integer
    Public Property gPrefRwyTailwind As Integer
    Public Property gHideLicenseInfo As Boolean
    Public Property gHidePilotId As Boolean
    Public Property gShowDeactivateButton As Boolean
    Public gActiveAcftEngineType As EngineType
    Public gArrivalRunwayChanging, gAutoLoadRecommendedProcedures As Boolean
    Public gSetTODManually As Boolean
    Public gCallSign As CallSign
    Public gReverseComChannels As Boolean = False
    Public gSettingJoystick As Boolean

    Public Property gPastHalfWayOnOutAndBack As Boolean
    Public Property gUpdateGroundTraffic As Boolean
    Public Property gUpdateAirborneTraffic As Boolean
    ''' <summary>
    ''' The two interval properties are in seconds. The distance interval and the proximity share
    ''' whatever unit the alert code measures in.
    ''' </summary>
    Public Property gTrafficNoJoyAlertIntervalSeconds As Integer = 60
    Public Property gTrafficSightedAlertIntervalSeconds As Integer = 180
    Public Property gTrafficNoJoyAlertDistanceInterval As Single = 3
    Public Property gTrafficAlertProximity As Single = 15
    Public Property gTrafficVertSeparationFt As Integer = 5000
    Public Property gAirborneTrafficAlertsOn As Boolean = True

    Private mFPWptList As New List(Of FPWpt)
    Private mFPWptFlag As Boolean
    Private mDecimalList As New List(Of Decimal)
    Private mCounterValue As Object = 0

    Public Function RandomBoolean() As Boolean
        ' One generator is built on the first call and kept for later calls; Next(0, 2) yields 0 or 1,
        ' so True comes back when it yields 1.
        Static rgen As Random = New Random()
        Return rgen.Next(0, 2) > 0
    End Function

    ''' <summary>
    ''' Returns True only when the file exists and cannot be opened for reading. A missing file
    ''' falls through and returns False.
    ''' </summary>
    Public Function FileInUse(ByVal sFile As String) As Boolean
        If IO.File.Exists(sFile) Then
            Try
                ' This File.Open overload requests FileShare.None, so any other open handle makes
                ' it throw. The handle is closed at once.
                IO.File.Open(sFile, IO.FileMode.Open, IO.FileAccess.Read).Close()
            Catch
                Return True
            End Try
        End If
    End Function

    Private Timer As System.Timers.Timer

    Public Sub StartMainTimer(MainForm As Form)

        ' A second call replaces the earlier timer and does not add to it, so the tick never fires
        ' twice a second.
        If Timer IsNot Nothing Then
            Timer.Stop()
            Timer.Dispose()
        End If
        Timer = New System.Timers.Timer(1000)
        ' Elapsed is marshalled onto the form's UI thread, so tick handlers may touch controls
        ' directly.
        Timer.SynchronizingObject = MainForm
        AddHandler Timer.Elapsed, AddressOf HandleTimerElapsed
        Timer.Start()
    End Sub

    ''' <summary>
    ''' Ticks that come with no simulator, or while it is paused, are dropped rather than queued for
    ''' later.
    ''' </summary>
    Friend Sub HandleTimerElapsed(sender As System.Object, e As System.EventArgs)
        If gSim Is Nothing Then Exit Sub
        If gSim.Paused Then Exit Sub
        If gSim.UserPaused Then Exit Sub
        modP2AEventGlobal.gOnMainSecondTimerFired()
    End Sub

    ''' <summary>
    ''' PositionIsBeforeSegment - Computes a bearing from the Pos and an on-course bearing from the First Wpt, and if that delta bearing is less than 90 the ACFT is still before Wpt1
    ''' and False if it is more than 90 degrees.
    ''' </summary>
    ''' <param name="Pos">Present position of aircraft</param>
    ''' <param name="Wpt1">First waypoint of segment in question</param>
    ''' <param name="Wpt2">Second waypoint of segemnt in question</param>
    ''' <param name="MagVar">Magnetic variation for use calculating on-course bearing</param>
    Public Function PositionIsBeforeSegment(ByVal Pos As GeoPoint, Wpt1 As FPWpt, Wpt2 As FPWpt, Optional ByVal MagVar As Decimal = Nothing) As Boolean
        ' A Decimal parameter defaulting to Nothing is 0, so passing 0 explicitly also falls back
        ' to Wpt2.MagVar. IIf evaluates both branches, so Wpt1 and Wpt2 must not be Nothing even
        ' when MagVar is given.
        Return PositionIsBeforeSegment(Pos, Wpt1.Position, Wpt2.Position, IIf(MagVar <> Nothing, MagVar, Wpt2.MagVar))
    End Function
    ''' <summary>
    ''' Before means Pos1 and Pos2 both lie within 90 degrees of the segment course as seen from
    ''' Pos. For example, on a 090 segment with the aircraft west of Pos1, both bearings are near
    ''' 090, the deltas are near 0, and the result is True.
    ''' </summary>
    Public Function PositionIsBeforeSegment(ByVal Pos As GeoPoint, Pos1 As GeoPoint, Pos2 As GeoPoint, Optional ByVal MagVar As Decimal = Nothing) As Boolean
        ' A missing point reads as not before, so callers cannot tell it apart from a real False.
        If Pos Is Nothing OrElse Pos1 Is Nothing OrElse Pos2 Is Nothing Then Return False 'Protect the non-fp waypoints for now
        ' The segment course uses MagVar while the aircraft bearings use gAcft.CurrentVariation.
        ' All are truncated to whole degrees.
        Dim Dir As Integer = Geo.GetMagneticCourseDegrees(Pos1, Pos2, MagVar)
        Dim BrgToWpt As Integer = Geo.GetMagneticCourseDegrees(Pos, Pos2, gAcft.CurrentVariation) 'Bring the bearing to the Wpt is current direction
        Dim BrgToWpt1 As Single = Geo.TurnToBearingDegrees(Geo.GetMagneticCourseDegrees(Pos, Pos1, gAcft.CurrentVariation), Dir) 'Bring the Wpt1 to ACFT to await direction
        If Math.Abs(Geo.TurnToBearingDegrees(BrgToWpt, Dir)) < 90 Then
            If Math.Abs(BrgToWpt1) < 90 Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' PositionIsAbeamSegment - Determines if Pos1 and Pos2 span the ACFT position on either side.  Returns true if so, false if not
    ''' </summary>
    ''' <param name="Pos">Present position of aircraft</param>
    ''' <param name="Pos1">First waypoint in segment</param>
    ''' <param name="Pos2">Second waypoint in segment</param>
    ''' <param name="MagVar">Magnetic variation for use calculating on-course bearing</param>
    Public Function PositionIsAbeamSegment(ByVal Pos As GeoPoint, ByVal Pos1 As GeoPoint, ByVal Pos2 As GeoPoint, Optional ByVal MagVar As Decimal = Nothing) As Boolean
        If Pos Is Nothing OrElse Pos1 Is Nothing OrElse Pos2 Is Nothing Then Return False 'Protect the non-fp waypoints for now
        Dim Dir As Integer = Geo.GetMagneticCourseDegrees(Pos1, Pos2, MagVar) 'Get on-course bearing in MagVar
        Dim BrgToWpt As Integer = Geo.GetMagneticCourseDegrees(Pos, Pos2, gAcft.CurrentVariation) 'Bring ACFT to Pos2 in current direction
        Dim BrgToWpt1 As Single = Geo.TurnToBearingDegrees(Geo.GetMagneticCourseDegrees(Pos, Pos1, gAcft.CurrentVariation), Dir) 'Bring Wpt1 to ACFT to await direction
        Dim BrgToWpt2 As Single = Geo.TurnToBearingDegrees(BrgToWpt, Dir) 'Bring Pos2 to ACFT to await direction
        'ACFT is abeam segment when one of Pos1 and Pos2 is forward and the other is behind (direction-wise)
        If Math.Abs(BrgToWpt2) <= 90 AndAlso Math.Abs(BrgToWpt1) >= 90 OrElse Math.Abs(BrgToWpt2) >= 90 AndAlso Math.Abs(BrgToWpt1) <= 90 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Past means both waypoints are more than 90 degrees off the segment course, the mirror of
    ''' PositionIsBeforeSegment. At exactly 90 degrees a position is neither before nor past.
    ''' </summary>
    Public Function PositionIsPastSegment(ByVal Pos As GeoPoint, Pos1 As GeoPoint, Pos2 As GeoPoint, Optional ByVal MagVar As Decimal = Nothing) As Boolean
        If Pos Is Nothing OrElse Pos1 Is Nothing OrElse Pos2 Is Nothing Then Return False 'Protect the non-fp waypoints for now
        Dim Dir As Integer = Geo.GetMagneticCourseDegrees(Pos1, Pos2, MagVar)
        Dim BrgToWpt As Integer = Geo.GetMagneticCourseDegrees(Pos, Pos2, gAcft.CurrentVariation)
        Dim BrgToWpt1 As Single = Geo.TurnToBearingDegrees(Geo.GetMagneticCourseDegrees(Pos, Pos1, gAcft.CurrentVariation), Dir)
        If Math.Abs(Geo.TurnToBearingDegrees(BrgToWpt, Dir)) > 90 Then
            If Math.Abs(BrgToWpt1) > 90 Then
                Return True
            End If
        End If
        Return False
    End Function

    Public Function PositionIsPastSegment(ByVal Pos As GeoPoint, Wpt1 As FPWpt, Wpt2 As FPWpt) As Boolean
        ' A missing waypoint counts as past here. The GeoPoint overload instead returns False when
        ' a position is Nothing.
        If Wpt1 Is Nothing OrElse Wpt2 Is Nothing Then Return True
        ' The segment course is computed with Wpt2's magnetic variation.
        Return PositionIsPastSegment(Pos, Wpt1.Position, Wpt2.Position, Wpt2.MagVar)
    End Function
    Public Function PositionIsAbeamSegment(ByVal Pos As GeoPoint, Wpt1 As FPWpt, Wpt2 As FPWpt) As Boolean
        ' Wpt1 and Wpt2 are dereferenced unguarded, and the segment course uses Wpt2's magnetic variation.
        Return PositionIsAbeamSegment(Pos, Wpt1.Position, Wpt2.Position, Wpt2.MagVar)
    End Function

    ''' <summary>
    ''' Keeps at most one controller per ParentAirport, in the order each airport first appears.
    ''' </summary>
    Public Function ResolveMultiControllersTypes(Ctlrs As List(Of ATCController)) As List(Of ATCController)
        Dim FinalCtlrs As List(Of ATCController) = New List(Of ATCController)
        ' With fewer than two controllers the same list instance comes back, not a copy.
        If Ctlrs.Count < 2 Then Return Ctlrs
        Dim AptCtlrs = Ctlrs.GroupBy(Function(acf) acf.ParentAirport)
        For Each apt In AptCtlrs
            If apt.Count = 1 Then FinalCtlrs.Add(apt.ToList.First) : Continue For 'If only one Ctlr, add it if the only one
            Dim ctlr As ATCController = ResolveMultiControllerType(apt.ToList) 'Otherwise, determine which takes priority based on Enum
            ' An airport whose controllers cannot be resolved is left out of the result entirely.
            If ctlr Is Nothing Then Continue For
            FinalCtlrs.Add(ctlr)
        Next
        Return FinalCtlrs
    End Function

End Module
