''' <summary>
''' Direction of a turn. TurnLeft/TurnRight are also read as Left/Right; ShortestTurn lets the
''' turn go whichever way is shorter. TERP_Leg.TurnDirection stores the same numbers.
''' </summary>
Public Enum TurnDirection As Integer
    TurnNone = 0
    TurnLeft = 1
    TurnRight = 2
    ShortestTurn = 3
    Left = 1
    Right = 2
End Enum

''' <summary>
''' ARINC 424 path terminators (leg types) of procedure legs, the numbers TERP_Leg.Type holds.
''' Not the same as FPWaypointType. CF_CourseFromFix is another name of CF_CourseToFix.
''' </summary>
Public Enum WaypointType As Integer
    Unknown = 0
    IF_InitialFix = 1
    TF_TrackToFix = 2
    CF_CourseToFix = 3
    CF_CourseFromFix = 3
    DF_DirectToFix = 4
    FA_CourseFromFixToAltitude = 5
    FC_CourseFromFixToDistance = 6
    FD_CourseFromFixToDMEDistance = 7
    FM_CourseFromFixToManualTermination = 8
    CA_CourseToAlt = 9
    CD_CourseToDMEDistance = 10
    CI_CourseToIntercept = 11
    CR_CourseToRadial = 12
    RF_RadiusToFix = 13
    AF_ArcToFix_DMEArc = 14
    VA_HeadingToAltitude = 15
    VD_HeadingToDMEDistance = 16
    VI_HeadingToIntercept = 17
    VM_HeadingToManualTransition = 18
    VR_HoldVR = 19
    PI_ProcedureTurnFollowedByCourseToFix = 20
    HA_HoldToAltitude = 21
    HF_HoldToFix = 22
    HM_HoldATFixToManualTermination = 23
End Enum

''' <summary>
''' Leg types of TERP_Leg.Type under the names the approach builder uses; where a name is an
''' ARINC 424 leg it has that leg's number in WaypointType.
''' </summary>
Public Enum TERPLegType As Integer
    Unknown = 0
    If__Initial_Fix = 1
    Waypoint = 2
    Course_to_fix = 3
    Heading__To_Fix = 4
    Final_Approach_Point_At_Altitude__From_Navaid = 5
    Final_Approach_Fix_At_Range_From_Navaid = 6
    Fix__To_DME_Distance = 7
    Course__To_Altitude = 9
    Course__To_DME_Distance = 10
    Heading__To_Altitude = 15
    Heading__To_Next_Course = 17
    Heading__To_Manual_Termination = 18
    Course_Reversal = 20
    Heading__To_Fix_And_Procedure_Turn = 24
    Heading__To_Altitude_TerminationMP = 25
End Enum

''' <summary>
''' Where a map label sits relative to its marker.
''' </summary>
Public Enum VerticalOffset As Integer
    Center = 0
    Above = 1
    Below = 2
End Enum

''' <summary>
''' Kinds of route point, combinable (Flags): a leg flown direct or along an airway, a runway,
''' a place/bearing/distance point, a final approach fix, and the E/V/R point marks.
''' </summary>
<Flags>
Public Enum FPWptType As Integer
    None = 0
    DCT = 1
    Airway = 2
    Runway = 4
    PBD = 8
    FAF = 16
    E = 32
    V = 64
    R = 128
    SEGMENT_MARKER = 256
End Enum

Public Enum FPWaypointProcedureType As Integer
    None = 0
    SID = 1
    STAR = 2
    Approach = 3
End Enum

Public Enum FPWaypointSpeedConstraintType As Integer
    NONE = 0
    AtOrBelow = 1
End Enum
