' Declares the enumerations the program shares: controller and frequency kinds, aircraft and
' flight-plan data, flight phases and triggers, airspace, approach, taxi and map types, plus one
' event-handler delegate and a licensing status type. Many members have explicit numbers, and
' several enums give two or three names to one number. For such a number, Enum.ToString or
' Enum.GetName may return any of its names, so code should compare values, not names. Where an
' enum has no member equal to 0, a field left at its default holds a value that matches no name.
' The imported serialization namespace is used only by the licensing status type.
Imports System.Runtime.Serialization

''' <summary>
''' Values run 0 to 53 without gaps, then the grouped pool kinds 60 to 69 and the underscore-led
''' frequency-use names 70 to 86. A new kind needs a number outside these ranges, or it silently
''' becomes an alias of an existing one.
''' </summary>
Public Enum ATCControllerType As Integer
    None = 0
    ATIS = 1
    MULTICOM = 2
    UNICOM = 3
    CTAF = 4
    Ground = 5
    Tower = 6
    ClearanceDelivery = 7
    Approach = 8
    Departure = 9
    Center = 10
    FSS = 11
    AWOS = 12
    ASOS = 13
    Clr_PreTaxi = 14
    Remote_ClrDel = 15
    Clr_Gnd = 16
    Clr_Gnd_Twr = 17
    Gnd_Twr = 18
    App_Dep = 19
    Twr_Uni = 20
    RadarDirector = 21
    Emergency = 22
    GateControl = 23
    HelicopterControl = 24
    Information = 25
    Military = 26
    Operations = 27
    PilotOperLights = 28
    RadarControl = 29
    AirportRadarControl = 30
    TerminalControlArea = 31
    Twr_Apr = 32
    Clr_Twr = 33
    Info_Twr = 34
    Info_FIS = 35
    Twr_Dep = 36
    Twr_FSS = 37
    ' A centre (area) controller owning airspaces, and an arrival-only ATIS.
    All = 38
    Arrival_ATIS = 39
    ' Kinds the controller and voice code tell apart that the navigation data does not list
    ' (not in the EF model; no stored controller has them).
    Ramp = 40
    Apron = 41
    Taxi = 42
    ASDE = 43
    Marshaller = 44
    Surface = 45
    Heliport = 46
    Arrival = 47
    FIN = 48
    TCHDN = 49
    Prime = 50
    Pattern = 51
    FlightFollowing = 52
    AI = 53
    ' Grouped kinds of the recorded contact messages.
    GLOBAL_ATC = 60
    DEPARTURE_POOL = 61
    CLEARANCE_DEPARTURE_APPROACH_POOL = 62
    TOWER_GROUND_DEPARTURE_APPROACH_GROUP_POOL = 63
    GENERAL_DEPARTURE_APPROACH_POOL = 64
    GROUND_DEPARTURE_POOL_APPROACH_POOL = 65
    TOWER_GROUND_APPROACH_POOL = 66
    GROUND_DEPARTURE_APPROACH_GROUP_POOL = 67
    GROUND_TWR_APPROACH_POOL = 68
    GROUND_TWR_DEPARTURE_POOL = 69
    ' Frequency-use names the voice assignment lists beside the usual kinds.
    _TAC_Approach = 70
    _TAC_Departure = 71
    _International_Arrival = 72
    _TAC_Ground_VFR = 73
    _TAC_Ground_IFR = 74
    _Launch_Site = 75
    _TAC_Tower = 76
    _TAC_Arrival_Tower = 77
    _TAC_Local_Tower = 78
    _Local = 79
    _Arriving_Tower = 80
    _ATIS_Departure = 81
    _Center_AF_Center_Remote_AF_Transmitter = 82
End Enum

''' <summary>
''' Numbered 0 to 7 without gaps, so a default-initialized value reads as GA_Small_Piston.
''' </summary>
Public Enum AircraftType As Integer
    GA_Small_Piston = 0
    GA_Medium_Piston = 1
    GA_Large_Piston = 2
    GA_TurboProp = 3
    GA_Small_Jet = 4
    GA_Jet = 5
    Comm_Jet = 6
    Comm_Heavy = 7
End Enum

Public Enum AirportInfo As Integer
    All = 0
    Comm = 1
    Runways = 2
End Enum

''' <summary>
''' Numbered 0 to 32, then 50 to 63 for the area kinds, leaving 33 to 49 unused. A number cast from
''' that gap gives a value with no name.
''' </summary>
Public Enum AirspaceType As Integer
    None = 0
    ARSA = 1
    ATZ = 2
    Class_A = 3
    Class_B = 4
    Class_C = 5
    Class_D = 6
    Class_E = 7
    Class_F = 8
    Class_G = 9
    MCA = 10
    CTA = 11
    CTL = 12
    Control_Zone = 13
    HPZ = 14
    HTZ = 15
    MATZ = 16
    MCTR = 17
    MTMA = 18
    Oceanic_Control = 19
    Radar_Zone = 20
    SRA = 21
    SRZ = 22
    TCA = 23
    TMA = 24
    TRSA = 25
    TIZ = 26
    UTA = 27
    UTL = 28
    PCA = 29
    TIA = 30
    E5 = 31
    Airway = 32
    Alert_Area = 50
    Buffer_Zone = 51
    Caution_Area = 52
    Danger_Area = 53
    Cross_Border_Area = 54
    TRA = 55
    TSA = 56
    MOA = 57
    Prohibited_Area = 58
    Restricted_Area = 59
    Advisory_Area = 60
    Training_Area = 61
    Warning_Area = 62
    ADIZ = 63
End Enum

Public Enum AirwaySegmentDirection As Integer
    Both = 0
    Forward = 1
    Backward = 2
    ' The order is given by the named from and to fixes.
    Explicit = 3
End Enum

''' <summary>
''' Both is 3, which equals Victor 1 Or Jet 2, so (value And Jet) = Jet holds for both Jet and Both.
''' No member is 0, so a default value names nothing.
''' </summary>
Public Enum AirwayType As Integer
    Victor = 1
    Jet = 2
    Both = 3
    ' Low-altitude airways are the Victor airways.
    Low = 1
End Enum

''' <summary>
''' Limits come in three bands: plain 0 to 4, ATC 5 to 8, user-set 9 to 13. A user-set limit is the
''' plain one plus 9 (AboveAltitude1 2 pairs with UserSet_AboveAlt 11), and an ATC limit is the
''' plain one plus 4 (AtAltitude1 1 pairs with ATC_AtAltitude 5).
''' </summary>
Public Enum AltitudeConstraint As Integer
    NoRestriction = 0
    AtAltitude1 = 1
    AboveAltitude1 = 2
    BelowAltitude1 = 3
    BetweenAlt1AndAlt2 = 4
    UserSet_NoRest = 9
    UserSet_AtAlt = 10
    UserSet_AboveAlt = 11
    UserSet_BelowAlt = 12
    UserSet_BetweenAlt1AndAlt2 = 13
    ATC_AtAltitude = 5
    ATC_AboveAltitude = 6
    ATC_BelowAltitude = 7
    ATC_BetweenAlt1AndAlt2 = 8
    ' Other names of the same limits.
    NoConstraint = 0
    AtOrAboveAltitude1 = 2
    AtOrBelowAltitude1 = 3
    UserSet_Above_Below = 13
End Enum

Public Enum AltitudeType As Integer
    None_Specified = 0
    MSL = 1
    AGL = 2
    Unlimited = 3
End Enum

''' <summary>
''' Members are declared out of numeric order. Enum.GetValues returns them sorted by number, with
''' aliased numbers repeated, so a list built from it does not follow this declaration order.
''' </summary>
Public Enum ApproachType As Integer
    GPS = 8
    VOR = 14
    NDB = 7
    ILS = 4
    LocalizerOnly = 6
    SDF = 13
    LDA = 15
    VOR_DME = 2
    NDB_DME = 9
    RNAV = 10
    Localizer_Backcourse = 1
    Unknown = 0
    IGS = 3
    GLS = 5
    VORTAC = 11
    TACAN = 12
    ''' <summary>
    ''' The visual pattern kinds sit at 20 to 22. This keeps them clear of the instrument kinds 0 to
    ''' 15 and of the navigation-data categories from 30 up.
    ''' </summary>
    VFRPattern = 20
    VFROverheadPattern = 21
    VisualStraightIn = 22
    ' Names of the navigation-data approach categories. Where one names a kind above it shares its
    ' number; the others follow from 30 up. None and NULL mean no type.
    None = 0
    NULL = 0
    VORDME = 2
    LOCBackcourse = 1
    RNAV_GPS = 8
    NDBDME = 9
    ChartedVisualFlightProcedure = 30
    CopterRNAV = 31
    ILSorLOCTypeApproaches = 32
    GLOBALNAVIGATIONSATELLITESYSTEM = 33
    VORorTACAndDMEorTACA = 34
    VORRNAV = 35
    DMERNAV = 36
    NDBandorNDBandDME = 37
    NDBorNDBDMERNAV = 38
    PARALLELVORApproaches = 39
    RNP = 40
End Enum

Public Enum CallSignType As Integer
    None = 0
    GA = 1
    Airline = 2
    Military = 3
End Enum

''' <summary>
''' Uses the usual sender-and-arguments event shape, so any Sub with this parameter list can handle
''' an event declared As CellOwnerDrawEventHandler.
''' </summary>
Public Delegate Sub CellOwnerDrawEventHandler(ByVal sender As Object, ByVal e As DGVCellDrawingEventArgs)

Public Enum ChartType As Integer
    Info = 0
    AirportDiagram = 1
    InstrumentApproach = 2
    STAR = 3
    SID = 4
End Enum

''' <summary>
''' Each corner is its own bit, so corners combine with Or and are tested with And: TopLeft Or
''' BottomRight is 9, and All is 1+2+4+8 = 15. Without the Flags attribute, ToString prints a mixed
''' value such as 9 as a number.
''' </summary>
Public Enum Corners As Integer
    None = 0
    TopLeft = 1
    TopRight = 2
    BottomLeft = 4
    BottomRight = 8
    All = 15
End Enum

''' <summary>
''' Starts at 1, so a variable left at its default of 0 matches no state.
''' </summary>
Public Enum CustomButtonState As Integer
    Normal = 1
    Hot = 2
    Pressed = 3
    Disabled = 4
    Focused = 5
End Enum

''' <summary>
''' None is 5, not 0, so an unassigned value reads as FPLN rather than None.
''' </summary>
Public Enum DirectToType As Integer
    FPLN = 0
    APT = 1
    VOR = 2
    NDB = 3
    INT = 4
    None = 5
End Enum

Public Enum DistanceUnits As Integer
    none = 0
    NM = 1
    KM = 2
    SM = 3
End Enum

Public Enum EngineType As Integer
    Piston = 0
    Jet = 1
    Sailplane = 2
    Helo = 3
    Rocket = 4
    Turboprop = 5
End Enum

Public Enum EventType As Integer
    VFRPatternDeparturePending = 0
    VFRClearanceReadbackPending = 1
    IFRClearanceReadbackPending = 2
    IFRDepartureHandoffPending = 3
    InitialDeparture = 4
    PendingDepartureRadius = 5
    PendingApproachRadius = 6
    PendingHandoff = 7
    ApproachPatternAltitudePending = 8
    PendingFirstApproachWaypoint = 9
    PendingNextApproachWaypoint = 10
    PendingFirstSTARWaypoint = 11
    PendingNextSTARWaypoint = 12
    PendingReturnToCourse = 13
    CrossRunwayPending = 14
    DepartureRunwayArrivalPending = 15
    ArrivalAtTakeoffPointPending = 16
    PendingAircraftLanding = 17
    PendingAircraftLandingTouchAndGo = 18
    PendingExitRunway = 19
End Enum

Public Enum FPRouteType As Integer
    LowAlt = 0
    HighAlt = 1
    Jet = 2
End Enum

''' <summary>
''' Numbers 1 to 10 name the same kinds as in NavFixType, so a cast between the two enums keeps its
''' meaning only in that range. For example, 11 is TOD here but Localizer in NavFixType.
''' </summary>
Public Enum FPWaypointType As Integer
    Unknown = 0
    UserDefined = 1
    VOR = 2
    NDB = 3
    Terminal_NDB = 4
    Waypoint = 5
    Terminal_Waypoint = 6
    Named = 7
    UnNamed = 8
    Runway = 9
    Airport = 10
    TOD = 11
    ArcSegment = 12
    ArcAnchor = 13
    TERP_Leg = 14
    NavFix = 15
    VFRPatternPoint = 16
    TOC = 17
    ActiveLeg = 18
    MissedApproachStep = 19
    NamedNavAidVorVdme = 20
    NamedUserWpt = 21
    NavAid = 22
    SimpleWaypoint = 23
End Enum

Public Enum FPWptOwnerType As Integer
    Route = 0
    SID = 1
    STAR = 2
    APPR = 3
    Temporary = 4
    DepartureAirport = 5
    DestinationAirport = 6
    ''' <summary>
    ''' Approach is an alias of APPR, not a new member, so the enum holds 15 distinct values, 0 to
    ''' 14.
    ''' </summary>
    Approach = 3
    Unknown = 7
    Airport = 8
    Airway = 9
    FinalApproachSeg = 10
    MissedApproach = 11
    Original = 12
    ROUTE_DISTANCE = 13
    STAR_TRNS = 14
End Enum

Public Enum FlightPlanStatus As Integer
    Created = 0
    Loaded = 1
    Filed = 2
    Delivered = 3
    ReadbackErrors = 4
    Activated = 5
    Flying = 6
    Closed = 7
End Enum

Public Enum FlightPlanType As Integer
    IFR = 0
    VFR = 1
    DomesticUS = 2
    Enroute = 3
    VFRGPSCrossCountry = 4
End Enum

''' <summary>
''' Any is 0, ahead of the states numbered 1 to 40 without gaps, so a default-initialized state
''' reads as Any.
''' </summary>
Public Enum FlightState As Integer
    Any = 0
    Initialized = 1
    FlightPlanFiled = 2
    FlightPlanDelivered = 3
    FlightPlanReadbackCorrect = 4
    TaxiOut = 5
    TaxiUnmonitored = 6
    AtDepartureRunway = 7
    NumberOneForDeparture = 8
    WaitingForLineUpPositionClear = 9
    ClearedToLineUpAndWait = 10
    AtTakeoffPoint = 11
    WaitingToCrossRunway = 12
    ClearedForTakeoff = 13
    TakeoffIFR = 14
    TakeoffVFR = 15
    DepartureIFR = 16
    DepartureVFR = 17
    DepartureVFRFlightFollowing = 18
    EnRouteIFR = 19
    EnRouteVFR = 20
    EnRouteVFRFlightFollow = 21
    IFRDescent = 22
    STARDescent = 23
    APPRDescent = 24
    TODDescent = 25
    IFRVectoredArrival = 26
    STARArrival = 27
    VFRArrival = 28
    VFRFlightFollowArrival = 29
    VectoredVisualApproach = 30
    VFRVectoredArrival = 31
    ClearedForApproach = 32
    ClearedForVectoredApproach = 33
    ClearedToLand = 34
    ClearedTouchAndGo = 35
    MissedApproach = 36
    LandingPattern = 37
    LandingRoll = 38
    TouchAndGoLandingRoll = 39
    TaxiIn = 40
End Enum

''' <summary>
''' Numbered 0 to 73 without gaps; the members after the handled-list comment continue the same
''' sequence.
''' </summary>
Public Enum FlightTrigger As Integer
    AboveAssignedAltitude = 0
    BelowAssignedAltitude = 1
    DynamicFlightTrigger = 2
    DirectToWaitOver = 3
    ConnectedToSIM = 4
    FltPlanClearanceDelivered = 5
    FltPlanReadbackCorrect = 6
    ClearedToTaxiOut = 7
    ClearOfActiveRunway = 8
    ArrivedAtCrossRunwayHoldPt = 9
    ClearedToCrossRunway = 10
    ArriveAtDepartureRunway = 11
    ClearedToLineUpAndWait = 12
    NumberOneForDeparture = 13
    FinalClearForTakeoff = 14
    LineUpPositionClear = 15
    RunwayClearForTakeoff = 16
    ActiveRunwayChanged = 17
    ArrivedAtTakeoffPoint = 18
    ClearedForTakeoff = 19
    OffRestrictedSpeed = 20
    OffAltitudeSpeed = 21
    AboveSIDAltitudeRestriction = 22
    OffAssignedFrequency = 23
    OffEnRouteCourse = 24
    OffAssignedHeading = 25
    OffEnRouteDescentRate = 26
    OffEnRouteAltitude = 27
    OffApproachCourse = 28
    OffApproachHeading = 29
    OffApproachAltitude = 30
    PastLastSIDAltitudeRestriction = 31
    ReachedTowerRadius = 32
    ReachedDepartureRadius = 33
    ReachedDepartureManualTermination = 34
    ReachedArrivalManualTermination = 35
    ReachedCenterRadius = 36
    ReachedNextClimbAltitude = 37
    ReachedArrivalSetup = 38
    ReachedVectorStartPoint = 39
    ReachedApproachStartWpt = 40
    ReachedTOD = 41
    ReachedTODNextAltitude = 42
    ReachedFirstSTARWaypoint = 43
    ReachedNextSTARWaypoint = 44
    ReachedLastSTARWaypoint = 45
    ReachedApproachIAF = 46
    ReachedApproachRadius = 47
    ReachedDestinationTowerRadius = 48
    ReachedFirstApproachWaypoint = 49
    ReachedNextApproachWaypoint = 50
    ReachedApproachInitialFix = 51
    ReachedLastApproachWaypoint = 52
    VectoredApproachStatusCheck = 53
    ReachedVectoredApproachTODDistance = 54
    ReachedFirstVectoredApproachWaypoint = 55
    ReachedNextVectoredApproachWaypoint = 56
    ReachedLastVectoredApproachWaypoint = 57
    ReachedApproachDelayedDescent = 58
    ReachedNextFltPlanWaypoint = 59
    Reached2MileFinal = 60
    ReachedFinalGoAroundDistance = 61
    PendingReturnToCourse = 62
    ReturnedToCourse = 63
    ReturnedToApproachCourse = 64
    LandingTouchdown = 65
    AircraftExitRunwayAfterLanding = 66
    StartedGoAround = 67
    CancelledIFR = 68
    CancelledFlightFollowing = 69
    ' Marks the controllers keep in the handled lists.
    ClearedToLand = 70
    MyNewFlightCycle = 71
    OffCoursePromptToDescend = 72
    OffAssignedApproachHeadingPromptToDescend = 73
End Enum

Public Enum FreqType As Integer
    Com1 = 0
    Com2 = 1
    Nav1 = 2
    Nav2 = 3
    Com1Standby = 4
    Com2Standby = 5
    Nav1Standby = 6
    Nav2Standby = 7
    ADF = 8
End Enum

Public Enum FuelAvailability As Integer
    No = 0
    Unknown = 1
    OnRequest = 2
    Yes = 3
End Enum

Public Enum FuelType As Integer
    AvGas_73 = 0
    JET = 1
    JET_A = 2
    JET_A1 = 3
    JET_AP = 4
    JET_B = 5
    JET_4 = 6
    JET_5 = 7
    AvGas_100 = 8
    AvGas_145 = 9
    MOGAS = 10
    AvGas_87 = 11
    Unknown = 12
    AvGas_130 = 13
End Enum

Public Enum GCursorMode As Integer
    Pan = 0
    FlightPlan = 1
    Navigate = 2
End Enum

Public Enum GMapMode As Integer
    Chart = 0
    Satellite = 1
    Ter = 2
    Street = 3
    Relief = 4
    IFR_Hi = 5
    IFR_Lo = 6
End Enum

Public Enum GPSState As Integer
    Initialized = 0
    FPLActivated = 1
    ApproachActivated = 2
End Enum

''' <summary>
''' Shares several names with FlightTrigger but not their numbers. OffApproachCourse is 0 here and
''' 28 there, so values must not be cast between the two enums.
''' </summary>
Public Enum GPSTrigger As Integer
    OffApproachCourse = 0
    OffApproachHeading = 1
    OffApproachAltitude = 2
    ReturnedToCourse = 3
    ReachedFirstApproachWaypoint = 4
    ReachedFinalApproachWaypoint = 5
End Enum

Public Enum GearType As Integer
    Fixed = 0
    Retractable = 1
    Slides = 2
End Enum

Public Enum HoldDistanceType As Integer
    NauticalMiles = 0
    Seconds = 1
End Enum

Public Enum HorizontalOffset As Integer
    None = 0
    Left = 1
    Center = 2
    Right = 3
End Enum

Public Enum InternationalUnitValue As Integer
    US = 0
    Metric_Feet = 1
    Metric = 2
End Enum

''' <summary>
''' Members of a Visual Basic module can be reached without the module name, so code can write
''' SORegistrationStatus directly.
''' </summary>
Public Module LicEnums
    ''' <summary>
    ''' With DataContract and EnumMember, the data-contract serializer writes each value by its
    ''' member name, so renaming a member changes what is written and what can be read back.
    ''' </summary>
    <Serializable>
    <DataContract>
    Public Enum SORegistrationStatus As Integer
        <EnumMember> UnknownError = 0
        <EnumMember> Success = 1
        <EnumMember> AlreadyActivatedOnThisMachine = 2
        <EnumMember> AlreadyActivatedOnAnotherMachine = 3
        <EnumMember> LicenseKeyNotActivated = 4
        <EnumMember> InvalidLicenseKey = 5
        <EnumMember> InvalidHardwareId = 6
        <EnumMember> InvalidProductId = 7
        <EnumMember> InvalidValidator = 8
        <EnumMember> EmptyKeyOrHdweId = 9
        <EnumMember> UserAuthenticationFailed = 10
    End Enum
End Module

''' <summary>
''' Flags makes combined values print as names: Control Or Shift is 6, and ToString gives "Control,
''' Shift".
''' </summary>
<Flags>
Public Enum ModifierKeys As Integer
    Alt = 1
    Control = 2
    Shift = 4
    Win = 8
End Enum

''' <summary>
''' Declared out of numeric order: UserDefined is 1 even though it is listed after Runway 9.
''' </summary>
Public Enum NavFixType As Integer
    VOR = 2
    NDB = 3
    Terminal_NDB = 4
    Waypoint = 5
    Terminal_Waypoint = 6
    Named = 7
    UnNamed = 8
    Runway = 9
    UserDefined = 1
    Airport = 10
    Localizer = 11
    NDB_DME = 12
    VORDME = 13
    VORTAC = 14
    ' Points that are only procedure leg ends or lat/long positions.
    LatLonWpt = 15
    TF_Leg = 16
    DF_Leg = 17
End Enum

Public Enum NavaidType As Integer
    none = 0
    VOR = 1
    VOR_DME = 2
    VORTAC = 3
    DME = 4
    TACAN = 5
    ILS_DME = 6
    NDB = 7
End Enum

''' <summary>
''' Starts at 1, so a default of 0 names no parking area.
''' </summary>
Public Enum ParkingAreaType As Integer
    Ramp_GA = 1
    Ramp_GA_Small = 2
    Ramp_GA_Medium = 3
    Ramp_GA_Large = 4
    Ramp_Cargo = 5
    Ramp_Mil_Cargo = 6
    Ramp_Mil_Combat = 7
    Gate_Small = 8
    Gate_Medium = 9
    Gate_Heavy = 10
    Dock_GA = 11
    Unknown = 12
    Unknown_2 = 13
End Enum

Public Enum PushbackType As Integer
    None = 0
    Left = 1
    Right = 2
    Both = 3
End Enum

Public Enum RunwayType As Integer
    LandRunway = 1
    WaterRunway = 2
    Helipad = 3
End Enum

Public Enum SIDSegmentType As Integer
    RunwayTransition = 1
    CommonRoute = 2
    EnrouteTransition = 3
    RNAVRunwayTransition = 4
    RNAVCommonRoute = 5
    RNAVEnrouteTransition = 6
End Enum

''' <summary>
''' Uses the same segment names as SIDSegmentType, but EnrouteTransition and RunwayTransition swap
''' numbers: EnrouteTransition is 1 here and 3 in SIDSegmentType. Segment types must not be cast
''' between the two enums.
''' </summary>
Public Enum STARSegmentType As Integer
    EnrouteTransition = 1
    CommonRoute = 2
    RunwayTransition = 3
    RNAVEnrouteTransition = 4
    RNAVCommonRoute = 5
    RNAVRunwayTransition = 6
    CF = 7
    CT = 8
End Enum

''' <summary>
''' Only 4 and 6 are named, so 0 and every other number name nothing.
''' </summary>
Public Enum SidType As Integer
    FromRunway = 4
    ToTransitionPt = 6
End Enum

Public Enum SkyCondition As Integer
    CLR = 0
    MCLR = 1
    FEW = 2
    SCT = 3
    BKN = 4
    OVC = 5
    CAVOK = 6
End Enum

Public Enum SpecialWaypointType As Integer
    NormalWaypoint = 0
    InitialApproach_IAF = 1
    FinalApproach_FAF = 2
    MissedApproachPoint_MAP = 3
End Enum

Public Enum SpeechInteractionType As Integer
    None = 0
    Information = 1
    Report = 2
    Readback = 3
    Request = 4
    ' A controller-to-pilot instruction (the grammar manager lists these).
    ATC_Instruction = 5
End Enum

''' <summary>
''' Three names share 0. AllAircraft is 1 and AtOrBelow is 2.
''' </summary>
Public Enum SpeedConstraint As Integer
    NoRestriction = 0
    AllAircraft = 1
    NoConstraint = 0
    None = 0
    AtOrBelow = 2
End Enum

''' <summary>
''' Numbers are not contiguous: 3, 5, 6, 10, 11, 19 and 24 to 28 are skipped, so a stored number in
''' one of those gaps casts to an unnamed value.
''' </summary>
Public Enum SurfaceType As Integer
    Concrete = 0
    Grass = 1
    Water = 2
    Asphalt = 4
    Clay = 7
    Snow = 8
    Ice = 9
    Dirt = 12
    Coral = 13
    Gravel = 14
    Oil_Treated = 15
    Steel_Mat = 16
    Bituminous = 17
    Brick = 18
    Macadam = 29
    Planks = 20
    Sand = 21
    Shale = 22
    Tarmac = 23
    Unknown = 254
End Enum

Public Enum TCAS_AcftMode As Integer
    Ground = 0
    Airborne = 1
End Enum

''' <summary>
''' Numbered 128 to 146 without gaps. No member is 0, so a default value names no state.
''' </summary>
Public Enum TCAS_AcftState As Integer
    Initializing = 128
    Sleeping = 129
    FilingFlightPlan = 130
    ObtainingClearance = 131
    PushBack_Back = 132
    PushBack_Turn = 133
    StartingUp = 134
    PreparingToTaxi = 135
    TaxiingOut = 136
    TakeOffWait = 137
    TakingOff = 138
    Departing = 139
    Enroute = 140
    InPattern = 141
    Landing = 142
    RollingOut = 143
    GoingAround = 144
    TaxiingIn = 145
    ShuttingDown = 146
End Enum

Public Enum TaxiPathType As Integer
    Taxi = 1
    Runway = 2
    Parking = 3
    Path = 4
    Closed = 5
    Vehicle = 6
    Parking2 = 7
End Enum

''' <summary>
''' Unknown is 3 even though it is declared after Parking 5. Kinds 0 to 7 come first, and those
''' numbered 8 to 17 follow.
''' </summary>
Public Enum TaxiPointType As Integer
    None = 0
    Normal = 1
    Hold_Short = 2
    ILS_Hold_Short = 4
    Parking = 5
    Unknown = 3
    Hold_Short_No_Draw = 6
    ILS_Hold_Short_No_Draw = 7
    ' Point kinds the taxiway maintenance map colours (frmTaxiwayGateMnt AddTaxiPoints). They are
    ' not in the data model's TaxiPointType, so no stored point has them.
    RUNWAY_START_POSITION = 8
    RUNWAY_END_POSITION = 9
    PARKING_HANGAR = 10
    TAXI_HOTSPOT_INBOUND = 11
    TAXI_HOTSPOT_OUTBOUND = 12
    RUNWAY_DESTINATION = 13
    TAXI_PARKING_AREA_BEGIN = 14
    BOARDING_RAMP_GA_SMALL = 15
    ' Hold points the taxi route keeps over a neighbouring duplicate (Controller.TaxiRequest).
    TakeOff = 16
    HoldingPoint = 17
End Enum
