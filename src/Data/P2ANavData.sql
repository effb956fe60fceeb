-- Navigation data that ships with the program: the schema of P2ADataModelContainer's tables
-- (as in P2ADataModel.ssdl) and a small real data set around San Francisco Bay (KSFO, KOAK,
-- KSJC). The SQLite replacement of SQL Server LocalDB (stubs/SQLiteEF6) runs this script to
-- create each database file (base and current-cycle) that is missing.
-- Coordinates are decimal degrees, frequencies MHz (NDBs kHz), lengths and elevations feet.

-- ===================================================================== schema
CREATE TABLE IF NOT EXISTS Airports (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Name NVARCHAR,
    ICAO_Code NVARCHAR,
    Elevation REAL,
    MagVar REAL,
    Country NVARCHAR,
    City NVARCHAR,
    State NVARCHAR,
    UserModified BIT,
    TransitionAltitude INTEGER,
    CountryCode NVARCHAR,
    Position_Latitude REAL,
    Position_Longitude REAL
);
CREATE TABLE IF NOT EXISTS Helipads (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    SurfaceType INTEGER,
    Elevation REAL,
    Length REAL,
    WIdth REAL,
    Heading REAL,
    UserModified BIT,
    Airport_Id INTEGER NOT NULL REFERENCES Airports(Id),
    Position_Latitude REAL,
    Position_Longitude REAL
);
CREATE TABLE IF NOT EXISTS FuelPoints (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    UserModified BIT,
    Airport_Id INTEGER NOT NULL REFERENCES Airports(Id),
    Position_Latitude REAL,
    Position_Longitude REAL
);
CREATE TABLE IF NOT EXISTS Fuels (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Type INTEGER,
    Availability INTEGER,
    FuelPoint_Id INTEGER NOT NULL REFERENCES FuelPoints(Id)
);
CREATE TABLE IF NOT EXISTS TaxiPoints (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Type INTEGER,
    Reverse BIT,
    Name NVARCHAR,
    Radius REAL,
    Heading REAL,
    PushbackType INTEGER,
    ParkType INTEGER,
    UserModified BIT,
    Airport_Id INTEGER NOT NULL REFERENCES Airports(Id),
    Position_Latitude REAL,
    Position_Longitude REAL
);
CREATE TABLE IF NOT EXISTS Taxiways (
    Id INTEGER PRIMARY KEY AUTOINCREMENT
);
CREATE TABLE IF NOT EXISTS TaxiPaths (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Type INTEGER,
    SurfaceType INTEGER,
    Width REAL,
    WeightLimit REAL,
    Name NVARCHAR,
    NameIndex TINYINT,
    UserModified BIT,
    Airport_Id INTEGER NOT NULL REFERENCES Airports(Id)
);
CREATE TABLE IF NOT EXISTS SIDs (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Name NVARCHAR,
    UserModified BIT,
    SIDSegmentType INTEGER,
    Airport_Id INTEGER NOT NULL REFERENCES Airports(Id),
    TransitionName NVARCHAR
);
CREATE TABLE IF NOT EXISTS STARs (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Name NVARCHAR,
    UserModified BIT,
    STARSegmentType INTEGER,
    Airport_Id INTEGER NOT NULL REFERENCES Airports(Id),
    TransitionName NVARCHAR
);
CREATE TABLE IF NOT EXISTS APPRTransitions (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Name NVARCHAR,
    TransitionFixICAO NVARCHAR,
    RunwayName NVARCHAR,
    FINALApproach_Id INTEGER NOT NULL REFERENCES FINALApproaches(Id),
    Airport_Id INTEGER NOT NULL REFERENCES Airports(Id)
);
CREATE TABLE IF NOT EXISTS FINALApproaches (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    ApprName NVARCHAR,
    RunwayName NVARCHAR,
    ApprType INTEGER,
    Runway_Id INTEGER NOT NULL REFERENCES Runways(Id),
    Airport_Id INTEGER NOT NULL REFERENCES Airports(Id),
    MissedApproachStartIndex INTEGER
);
CREATE TABLE IF NOT EXISTS ATCControllers (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Name NVARCHAR,
    Type INTEGER,
    Frequency REAL,
    ICAO NVARCHAR,
    Code NVARCHAR,
    Title NVARCHAR,
    UserModified BIT,
    Airport_Id INTEGER REFERENCES Airports(Id),
    Position_Latitude REAL,
    Position_Longitude REAL
);
CREATE TABLE IF NOT EXISTS Runways (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Name NVARCHAR,
    Heading REAL,
    Length REAL,
    Width REAL,
    Elevation REAL,
    SurfaceType INTEGER,
    Type INTEGER,
    Landing BIT,
    Takeoff BIT,
    PreferredRunwayNoWind BIT,
    UserModified BIT,
    PatternDirection NVARCHAR,
    PatternAltitude REAL,
    Airport_Id INTEGER NOT NULL REFERENCES Airports(Id),
    Position_Latitude REAL,
    Position_Longitude REAL
);
CREATE TABLE IF NOT EXISTS ILSs (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Name NVARCHAR,
    Frequency REAL,
    Range REAL,
    Bearing REAL,
    Elevation REAL,
    Identifier NVARCHAR,
    LocalizerOnly BIT,
    MagVar REAL,
    Backcourse BIT,
    Width REAL,
    UserModified BIT,
    Runway_Id INTEGER REFERENCES Runways(Id),
    CountryCode NVARCHAR,
    Airport_ICAO NVARCHAR,
    Position_Latitude REAL,
    Position_Longitude REAL
);
CREATE TABLE IF NOT EXISTS GlideSlopes (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Elevation REAL,
    Range REAL,
    Pitch REAL,
    UserModified BIT,
    ILS_Id INTEGER REFERENCES ILSs(Id),
    Position_Latitude REAL,
    Position_Longitude REAL
);
CREATE TABLE IF NOT EXISTS DMEs (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Elevation REAL,
    Range REAL,
    UserModified BIT,
    ILS_Id INTEGER REFERENCES ILSs(Id),
    VOR_Id INTEGER REFERENCES VORs(Id),
    Frequency REAL,
    Position_Latitude REAL,
    Position_Longitude REAL
);
CREATE TABLE IF NOT EXISTS NDBs (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Name NVARCHAR,
    MagVar REAL,
    Identifier NVARCHAR,
    Elevation REAL,
    Range REAL,
    Frequency REAL,
    Airport_ICAO NVARCHAR,
    UserModified BIT,
    CountryCode NVARCHAR,
    Position_Latitude REAL,
    Position_Longitude REAL
);
CREATE TABLE IF NOT EXISTS VORs (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Name NVARCHAR,
    MagVar REAL,
    Identifier NVARCHAR,
    Type INTEGER,
    Elevation REAL,
    Range REAL,
    Frequency REAL,
    DMEOnly BIT,
    DMEPresent BIT,
    Airport_ICAO NVARCHAR,
    UserModified BIT,
    CountryCode NVARCHAR,
    Position_Latitude REAL,
    Position_Longitude REAL
);
CREATE TABLE IF NOT EXISTS Airways (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Identifier NVARCHAR,
    UserModified BIT
);
CREATE TABLE IF NOT EXISTS AirwaySegments (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Type INTEGER,
    UserModified BIT,
    Fix1Identifier NVARCHAR,
    Fix2Identifier NVARCHAR,
    Airway_Id INTEGER REFERENCES Airways(Id),
    NavFix1_Id INTEGER REFERENCES NavFixes(Id),
    NavFix2_Id INTEGER REFERENCES NavFixes(Id),
    TopAltitudeFt INTEGER,
    BottomAltitudeFt INTEGER,
    Direction INTEGER,
    Fix1_Position_Latitude REAL,
    Fix1_Position_Longitude REAL,
    Fix2_Position_Latitude REAL,
    Fix2_Position_Longitude REAL
);
CREATE TABLE IF NOT EXISTS NavFixes (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Identifier NVARCHAR,
    MagVar REAL,
    Type INTEGER,
    UserModified BIT,
    CountryCode NVARCHAR,
    Position_Latitude REAL,
    Position_Longitude REAL
);
CREATE TABLE IF NOT EXISTS Gates (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Name NVARCHAR,
    Type INTEGER,
    Airport_Id INTEGER REFERENCES Airports(Id),
    Position_Latitude REAL,
    Position_Longitude REAL
);
CREATE TABLE IF NOT EXISTS TERP_Leg (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Type INTEGER,
    Identifier NVARCHAR,
    Latitude REAL,
    Longitude REAL,
    NavaidIdentifier NVARCHAR,
    WPtBearing REAL,
    WPDistance REAL,
    AltitudeConstraint INTEGER,
    FirstAltitude INTEGER,
    SecondAltitude INTEGER,
    SpeedConstraint INTEGER,
    FirstSpeed INTEGER,
    SecondSpeed INTEGER,
    SpecialWaypoint INTEGER,
    OverFlyWaypoint BIT,
    MissedApprFix BIT,
    TurnDirection INTEGER,
    MagCourse REAL,
    DistanceNM REAL,
    SweepAngle REAL,
    DMEDistanceNM REAL,
    StartRadial INTEGER,
    ArcCenterFix_Id INTEGER,
    Radius REAL,
    LegDistanceType INTEGER,
    APPRTransition_Id INTEGER REFERENCES APPRTransitions(Id),
    STAR_Id INTEGER REFERENCES STARs(Id),
    FINALApproach_Id INTEGER REFERENCES FINALApproaches(Id),
    SID_Id INTEGER REFERENCES SIDs(Id),
    NavaidNavFix_Id INTEGER,
    NavaidType INTEGER,
    NavFix_Id INTEGER
);
CREATE TABLE IF NOT EXISTS Airspaces (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Radius REAL,
    Type INTEGER,
    TopAltitude REAL,
    TopAltitudeType INTEGER,
    BaseAltitude REAL,
    BaseAltitudeType INTEGER,
    Name NVARCHAR,
    TopLeftPosition_Latitude REAL,
    TopLeftPosition_Longitude REAL,
    BotRightPosition_Latitude REAL,
    BotRightPosition_Longitude REAL,
    UserModified BIT,
    Airport_Id INTEGER
);
CREATE TABLE IF NOT EXISTS BoundaryPoints (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Position_Latitude REAL,
    Position_Longitude REAL,
    BoundaryVia INTEGER,
    CenterPosition_Latitude REAL,
    CenterPosition_Longitude REAL,
    ArcDistance REAL,
    ArcBearing REAL,
    AirspaceId INTEGER REFERENCES Airspaces(Id),
    UserModified BIT
);
CREATE TABLE IF NOT EXISTS TaxiPathTaxiPoint (
    TaxiPaths_Id INTEGER NOT NULL REFERENCES TaxiPaths(Id),
    TaxiPoints_Id INTEGER NOT NULL REFERENCES TaxiPoints(Id),
    PRIMARY KEY (TaxiPaths_Id, TaxiPoints_Id)
);
CREATE TABLE IF NOT EXISTS AirspaceATCController (
    Airspace_Id INTEGER NOT NULL REFERENCES Airspaces(Id),
    ATCController_Id INTEGER NOT NULL REFERENCES ATCControllers(Id),
    PRIMARY KEY (Airspace_Id, ATCController_Id)
);

-- ===================================================================== data

-- Airports (MagVar: east variation positive; elevations in feet)
INSERT INTO Airports (Id, Name, ICAO_Code, Elevation, MagVar, Country, City, State, UserModified, TransitionAltitude, CountryCode, Position_Latitude, Position_Longitude) VALUES (1, 'San Francisco International', 'KSFO', 13.0, 13.0, 'United States', 'San Francisco', 'California', 0, 18000, 'K2', 37.618972, -122.374889);
INSERT INTO Airports (Id, Name, ICAO_Code, Elevation, MagVar, Country, City, State, UserModified, TransitionAltitude, CountryCode, Position_Latitude, Position_Longitude) VALUES (2, 'Metropolitan Oakland International', 'KOAK', 9.0, 13.0, 'United States', 'Oakland', 'California', 0, 18000, 'K2', 37.721278, -122.220722);
INSERT INTO Airports (Id, Name, ICAO_Code, Elevation, MagVar, Country, City, State, UserModified, TransitionAltitude, CountryCode, Position_Latitude, Position_Longitude) VALUES (3, 'Norman Y. Mineta San Jose International', 'KSJC', 62.0, 13.0, 'United States', 'San Jose', 'California', 0, 18000, 'K2', 37.362597, -121.929022);

-- Runways: one row per runway end; Position is the threshold, Heading magnetic, Length/Width/Elevation feet, PatternAltitude feet above the runway, PatternDirection L or R
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (1, '10L', 104.0, 11870.0, 200.0, 10.0, 4, 1, 1, 1, 0, 0, 'L', 1000.0, 1, 37.628715, -122.393391);
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (2, '28R', 284.0, 11870.0, 200.0, 13.0, 4, 1, 1, 1, 1, 0, 'R', 1000.0, 1, 37.613484, -122.357091);
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (3, '10R', 104.0, 11381.0, 200.0, 10.0, 4, 1, 1, 1, 0, 0, 'R', 1000.0, 1, 37.62651, -122.39308);
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (4, '28L', 284.0, 11381.0, 200.0, 13.0, 4, 1, 1, 1, 1, 0, 'L', 1000.0, 1, 37.611907, -122.358276);
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (5, '01R', 14.0, 8650.0, 200.0, 10.0, 4, 1, 1, 1, 0, 0, 'R', 1000.0, 1, 37.606291, -122.381703);
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (6, '19L', 194.0, 8650.0, 200.0, 13.0, 4, 1, 1, 1, 0, 0, 'L', 1000.0, 1, 37.627245, -122.367694);
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (7, '01L', 14.0, 7650.0, 200.0, 10.0, 4, 1, 1, 1, 0, 0, 'L', 1000.0, 1, 37.607898, -122.382944);
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (8, '19R', 194.0, 7650.0, 200.0, 13.0, 4, 1, 1, 1, 0, 0, 'R', 1000.0, 1, 37.62643, -122.370555);
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (9, '12', 117.0, 10520.0, 150.0, 6.0, 4, 1, 1, 1, 0, 0, 'L', 1000.0, 2, 37.719593, -122.239988);
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (10, '30', 297.0, 10520.0, 150.0, 9.0, 4, 1, 1, 1, 1, 0, 'R', 1000.0, 2, 37.7009, -122.212233);
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (11, '10L', 97.0, 6213.0, 150.0, 9.0, 4, 1, 1, 1, 0, 0, 'L', 1000.0, 2, 37.7303, -122.2249);
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (12, '28R', 277.0, 6213.0, 150.0, 9.0, 4, 1, 1, 1, 0, 0, 'R', 1000.0, 2, 37.724306, -122.204745);
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (13, '10R', 97.0, 5458.0, 150.0, 9.0, 4, 1, 1, 1, 0, 0, 'R', 1000.0, 2, 37.7272, -122.2231);
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (14, '28L', 277.0, 5458.0, 150.0, 9.0, 4, 1, 1, 1, 0, 0, 'L', 1000.0, 2, 37.721935, -122.205395);
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (15, '12L', 124.0, 11000.0, 150.0, 56.0, 0, 1, 1, 1, 0, 0, 'L', 1000.0, 3, 37.3736, -121.9369);
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (16, '30R', 304.0, 11000.0, 150.0, 44.0, 0, 1, 1, 1, 1, 0, 'R', 1000.0, 3, 37.351225, -121.91147);
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (17, '12R', 124.0, 11000.0, 150.0, 56.0, 0, 1, 1, 1, 0, 0, 'R', 1000.0, 3, 37.3718, -121.9413);
INSERT INTO Runways (Id, Name, Heading, Length, Width, Elevation, SurfaceType, Type, Landing, Takeoff, PreferredRunwayNoWind, UserModified, PatternDirection, PatternAltitude, Airport_Id, Position_Latitude, Position_Longitude) VALUES (18, '30L', 304.0, 11000.0, 150.0, 44.0, 0, 1, 1, 1, 1, 0, 'L', 1000.0, 3, 37.349425, -121.915871);

-- ILS (localizer at the far end of the runway, facing the approach)
INSERT INTO ILSs (Id, Name, Frequency, Range, Bearing, Elevation, Identifier, LocalizerOnly, MagVar, Backcourse, Width, UserModified, Runway_Id, CountryCode, Airport_ICAO, Position_Latitude, Position_Longitude) VALUES (1, 'ILS RWY 28R', 111.7, 27.0, 284.0, 13.0, 'IGWQ', 0, 13.0, 0, 5.0, 0, 2, 'K2', 'KSFO', 37.628715, -122.393391);
INSERT INTO GlideSlopes (Id, Elevation, Range, Pitch, UserModified, ILS_Id, Position_Latitude, Position_Longitude) VALUES (1, 13.0, 10.0, 3.0, 0, 1, 37.612199, -122.353906);
INSERT INTO ILSs (Id, Name, Frequency, Range, Bearing, Elevation, Identifier, LocalizerOnly, MagVar, Backcourse, Width, UserModified, Runway_Id, CountryCode, Airport_ICAO, Position_Latitude, Position_Longitude) VALUES (2, 'ILS RWY 28L', 109.55, 27.0, 284.0, 13.0, 'ISIA', 0, 13.0, 0, 5.0, 0, 4, 'K2', 'KSFO', 37.62651, -122.39308);
INSERT INTO GlideSlopes (Id, Elevation, Range, Pitch, UserModified, ILS_Id, Position_Latitude, Position_Longitude) VALUES (2, 13.0, 10.0, 3.0, 0, 2, 37.610622, -122.355091);
INSERT INTO ILSs (Id, Name, Frequency, Range, Bearing, Elevation, Identifier, LocalizerOnly, MagVar, Backcourse, Width, UserModified, Runway_Id, CountryCode, Airport_ICAO, Position_Latitude, Position_Longitude) VALUES (3, 'ILS RWY 30', 108.7, 27.0, 297.0, 9.0, 'IINB', 0, 13.0, 0, 5.0, 0, 10, 'K2', 'KOAK', 37.719593, -122.239988);
INSERT INTO GlideSlopes (Id, Elevation, Range, Pitch, UserModified, ILS_Id, Position_Latitude, Position_Longitude) VALUES (3, 9.0, 10.0, 3.0, 0, 3, 37.69908, -122.209492);
INSERT INTO ILSs (Id, Name, Frequency, Range, Bearing, Elevation, Identifier, LocalizerOnly, MagVar, Backcourse, Width, UserModified, Runway_Id, CountryCode, Airport_ICAO, Position_Latitude, Position_Longitude) VALUES (4, 'ILS RWY 30L', 111.1, 27.0, 304.0, 44.0, 'ISJC', 0, 13.0, 0, 5.0, 0, 18, 'K2', 'KSJC', 37.3718, -121.9413);
INSERT INTO GlideSlopes (Id, Elevation, Range, Pitch, UserModified, ILS_Id, Position_Latitude, Position_Longitude) VALUES (4, 44.0, 10.0, 3.0, 0, 4, 37.347354, -121.913442);

-- ATC controllers (Type = ATCControllerType: 1 ATIS, 5 Ground, 6 Tower, 7 Clearance, 8 Approach, 9 Departure, 38 All = centre)
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (1, 'San Francisco ATIS', 1, 118.85, 'KSFO', 'KSFO', 'San Francisco ATIS', 0, 1, 37.618972, -122.374889);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (2, 'San Francisco Clearance', 7, 118.2, 'KSFO', 'KSFO', 'San Francisco Clearance', 0, 1, 37.618972, -122.374889);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (3, 'San Francisco Ground', 5, 121.8, 'KSFO', 'KSFO', 'San Francisco Ground', 0, 1, 37.618972, -122.374889);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (4, 'San Francisco Tower', 6, 120.5, 'KSFO', 'KSFO', 'San Francisco Tower', 0, 1, 37.618972, -122.374889);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (5, 'NorCal Approach', 8, 135.65, 'KSFO', 'KSFO', 'NorCal Approach', 0, 1, 37.618972, -122.374889);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (6, 'NorCal Departure', 9, 135.1, 'KSFO', 'KSFO', 'NorCal Departure', 0, 1, 37.618972, -122.374889);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (7, 'Oakland ATIS', 1, 133.775, 'KOAK', 'KOAK', 'Oakland ATIS', 0, 2, 37.721278, -122.220722);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (8, 'Oakland Clearance', 7, 121.1, 'KOAK', 'KOAK', 'Oakland Clearance', 0, 2, 37.721278, -122.220722);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (9, 'Oakland Ground', 5, 121.75, 'KOAK', 'KOAK', 'Oakland Ground', 0, 2, 37.721278, -122.220722);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (10, 'Oakland Tower', 6, 118.3, 'KOAK', 'KOAK', 'Oakland Tower', 0, 2, 37.721278, -122.220722);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (11, 'NorCal Approach', 8, 134.5, 'KOAK', 'KOAK', 'NorCal Approach', 0, 2, 37.721278, -122.220722);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (12, 'NorCal Departure', 9, 135.4, 'KOAK', 'KOAK', 'NorCal Departure', 0, 2, 37.721278, -122.220722);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (13, 'San Jose ATIS', 1, 126.95, 'KSJC', 'KSJC', 'San Jose ATIS', 0, 3, 37.362597, -121.929022);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (14, 'San Jose Clearance', 7, 118.0, 'KSJC', 'KSJC', 'San Jose Clearance', 0, 3, 37.362597, -121.929022);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (15, 'San Jose Ground', 5, 121.7, 'KSJC', 'KSJC', 'San Jose Ground', 0, 3, 37.362597, -121.929022);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (16, 'San Jose Tower', 6, 124.0, 'KSJC', 'KSJC', 'San Jose Tower', 0, 3, 37.362597, -121.929022);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (17, 'NorCal Approach', 8, 120.1, 'KSJC', 'KSJC', 'NorCal Approach', 0, 3, 37.362597, -121.929022);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (18, 'NorCal Departure', 9, 121.3, 'KSJC', 'KSJC', 'NorCal Departure', 0, 3, 37.362597, -121.929022);
INSERT INTO ATCControllers (Id, Name, Type, Frequency, ICAO, Code, Title, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (19, 'Oakland Center', 38, 127.8, 'ZOA', 'ZOA', 'Oakland ARTCC', 0, NULL, 37.543, -122.016);

-- Airspace of the centre (Type 13 as the centre importer writes) and its boundary
INSERT INTO Airspaces (Id, Radius, Type, TopAltitude, TopAltitudeType, BaseAltitude, BaseAltitudeType, Name, TopLeftPosition_Latitude, TopLeftPosition_Longitude, BotRightPosition_Latitude, BotRightPosition_Longitude, UserModified, Airport_Id) VALUES (1, NULL, 13, 60000.0, NULL, 0.0, NULL, 'Oakland ARTCC', 38.5, -123.5, 36.5, -121.0, 0, NULL);
INSERT INTO BoundaryPoints (Id, Position_Latitude, Position_Longitude, BoundaryVia, CenterPosition_Latitude, CenterPosition_Longitude, ArcDistance, ArcBearing, AirspaceId, UserModified) VALUES (1, 38.5, -123.5, NULL, NULL, NULL, NULL, NULL, 1, 0);
INSERT INTO BoundaryPoints (Id, Position_Latitude, Position_Longitude, BoundaryVia, CenterPosition_Latitude, CenterPosition_Longitude, ArcDistance, ArcBearing, AirspaceId, UserModified) VALUES (2, 38.5, -121.0, NULL, NULL, NULL, NULL, NULL, 1, 0);
INSERT INTO BoundaryPoints (Id, Position_Latitude, Position_Longitude, BoundaryVia, CenterPosition_Latitude, CenterPosition_Longitude, ArcDistance, ArcBearing, AirspaceId, UserModified) VALUES (3, 36.5, -121.0, NULL, NULL, NULL, NULL, NULL, 1, 0);
INSERT INTO BoundaryPoints (Id, Position_Latitude, Position_Longitude, BoundaryVia, CenterPosition_Latitude, CenterPosition_Longitude, ArcDistance, ArcBearing, AirspaceId, UserModified) VALUES (4, 36.5, -123.5, NULL, NULL, NULL, NULL, NULL, 1, 0);
INSERT INTO AirspaceATCController (Airspace_Id, ATCController_Id) VALUES (1, 19);

-- VORs (frequencies MHz; Type = VORILSType: 1 VOR with long-range DME) and their DMEs
INSERT INTO VORs (Id, Name, MagVar, Identifier, Type, Elevation, Range, Frequency, DMEOnly, DMEPresent, Airport_ICAO, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (1, 'San Francisco', 17.0, 'SFO', 1, 13.0, 130.0, 115.8, 0, 1, NULL, 0, 'K2', 37.619497, -122.373897);
INSERT INTO DMEs (Id, Elevation, Range, UserModified, ILS_Id, VOR_Id, Frequency, Position_Latitude, Position_Longitude) VALUES (1, 13.0, 130.0, 0, NULL, 1, 115.8, 37.619497, -122.373897);
INSERT INTO VORs (Id, Name, MagVar, Identifier, Type, Elevation, Range, Frequency, DMEOnly, DMEPresent, Airport_ICAO, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (2, 'Oakland', 17.0, 'OAK', 1, 9.0, 130.0, 116.8, 0, 1, NULL, 0, 'K2', 37.725897, -122.223597);
INSERT INTO DMEs (Id, Elevation, Range, UserModified, ILS_Id, VOR_Id, Frequency, Position_Latitude, Position_Longitude) VALUES (2, 9.0, 130.0, 0, NULL, 2, 116.8, 37.725897, -122.223597);
INSERT INTO VORs (Id, Name, MagVar, Identifier, Type, Elevation, Range, Frequency, DMEOnly, DMEPresent, Airport_ICAO, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (3, 'San Jose', 17.0, 'SJC', 1, 56.0, 130.0, 114.1, 0, 1, NULL, 0, 'K2', 37.374703, -121.944644);
INSERT INTO DMEs (Id, Elevation, Range, UserModified, ILS_Id, VOR_Id, Frequency, Position_Latitude, Position_Longitude) VALUES (3, 56.0, 130.0, 0, NULL, 3, 114.1, 37.374703, -121.944644);
INSERT INTO VORs (Id, Name, MagVar, Identifier, Type, Elevation, Range, Frequency, DMEOnly, DMEPresent, Airport_ICAO, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (4, 'Woodside', 17.0, 'OSI', 1, 2270.0, 130.0, 113.9, 0, 1, NULL, 0, 'K2', 37.392511, -122.281306);
INSERT INTO DMEs (Id, Elevation, Range, UserModified, ILS_Id, VOR_Id, Frequency, Position_Latitude, Position_Longitude) VALUES (4, 2270.0, 130.0, 0, NULL, 4, 113.9, 37.392511, -122.281306);
INSERT INTO VORs (Id, Name, MagVar, Identifier, Type, Elevation, Range, Frequency, DMEOnly, DMEPresent, Airport_ICAO, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (5, 'Sausalito', 17.0, 'SAU', 1, 1040.0, 130.0, 116.2, 0, 1, NULL, 0, 'K2', 37.855306, -122.522833);
INSERT INTO DMEs (Id, Elevation, Range, UserModified, ILS_Id, VOR_Id, Frequency, Position_Latitude, Position_Longitude) VALUES (5, 1040.0, 130.0, 0, NULL, 5, 116.2, 37.855306, -122.522833);
INSERT INTO VORs (Id, Name, MagVar, Identifier, Type, Elevation, Range, Frequency, DMEOnly, DMEPresent, Airport_ICAO, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (6, 'Point Reyes', 17.0, 'PYE', 1, 1390.0, 130.0, 113.7, 0, 1, NULL, 0, 'K2', 38.079658, -122.867694);
INSERT INTO DMEs (Id, Elevation, Range, UserModified, ILS_Id, VOR_Id, Frequency, Position_Latitude, Position_Longitude) VALUES (6, 1390.0, 130.0, 0, NULL, 6, 113.7, 38.079658, -122.867694);

-- NDBs (frequencies kHz)
INSERT INTO NDBs (Id, Name, MagVar, Identifier, Elevation, Range, Frequency, Airport_ICAO, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (1, 'Half Moon Bay', 14.0, 'HAF', 0.0, 25.0, 335.0, NULL, 0, 'K2', 37.5131, -122.5008);
INSERT INTO NDBs (Id, Name, MagVar, Identifier, Elevation, Range, Frequency, Airport_ICAO, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (2, 'Oakland LOM', 14.0, 'OA', 0.0, 25.0, 341.0, NULL, 0, 'K2', 37.6578, -122.1203);

-- Fixes: the VORs and NDBs as fixes, and the waypoints of the airway, STAR, SID and approach (Type = NavFixType)
INSERT INTO NavFixes (Id, Identifier, MagVar, Type, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (1, 'SFO', 14.0, 13, 0, 'K2', 37.619497, -122.373897);
INSERT INTO NavFixes (Id, Identifier, MagVar, Type, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (2, 'OAK', 14.0, 13, 0, 'K2', 37.725897, -122.223597);
INSERT INTO NavFixes (Id, Identifier, MagVar, Type, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (3, 'SJC', 14.0, 13, 0, 'K2', 37.374703, -121.944644);
INSERT INTO NavFixes (Id, Identifier, MagVar, Type, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (4, 'OSI', 14.0, 13, 0, 'K2', 37.392511, -122.281306);
INSERT INTO NavFixes (Id, Identifier, MagVar, Type, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (5, 'SAU', 14.0, 13, 0, 'K2', 37.855306, -122.522833);
INSERT INTO NavFixes (Id, Identifier, MagVar, Type, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (6, 'PYE', 14.0, 13, 0, 'K2', 38.079658, -122.867694);
INSERT INTO NavFixes (Id, Identifier, MagVar, Type, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (7, 'HAF', 14.0, 3, 0, 'K2', 37.5131, -122.5008);
INSERT INTO NavFixes (Id, Identifier, MagVar, Type, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (8, 'SERFR', 14.0, 5, 0, 'K2', 36.068, -121.3647);
INSERT INTO NavFixes (Id, Identifier, MagVar, Type, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (9, 'NRRLI', 14.0, 5, 0, 'K2', 36.4956, -121.6983);
INSERT INTO NavFixes (Id, Identifier, MagVar, Type, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (10, 'WWAVS', 14.0, 5, 0, 'K2', 36.7415, -121.8942);
INSERT INTO NavFixes (Id, Identifier, MagVar, Type, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (11, 'EPICK', 14.0, 5, 0, 'K2', 36.9508, -121.9519);
INSERT INTO NavFixes (Id, Identifier, MagVar, Type, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (12, 'EDDYY', 14.0, 5, 0, 'K2', 37.3264, -122.0997);
INSERT INTO NavFixes (Id, Identifier, MagVar, Type, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (13, 'SWELS', 14.0, 5, 0, 'K2', 37.3681, -122.1509);
INSERT INTO NavFixes (Id, Identifier, MagVar, Type, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (14, 'MENLO', 14.0, 5, 0, 'K2', 37.4639, -122.1533);
INSERT INTO NavFixes (Id, Identifier, MagVar, Type, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (15, 'AXMUL', 14.0, 6, 0, 'K2', 37.568759, -122.251556);
INSERT INTO NavFixes (Id, Identifier, MagVar, Type, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (16, 'DUMBA', 14.0, 6, 0, 'K2', 37.534627, -122.167391);
INSERT INTO NavFixes (Id, Identifier, MagVar, Type, UserModified, CountryCode, Position_Latitude, Position_Longitude) VALUES (17, 'SSTIK', 14.0, 5, 0, 'K2', 37.9333, -123.05);

-- Airway V27: PYE - SAU - SFO - OSI
INSERT INTO Airways (Id, Identifier, UserModified) VALUES (1, 'V27', 0);
INSERT INTO AirwaySegments (Id, Type, UserModified, Fix1Identifier, Fix2Identifier, Airway_Id, NavFix1_Id, NavFix2_Id, TopAltitudeFt, BottomAltitudeFt, Direction, Fix1_Position_Latitude, Fix1_Position_Longitude, Fix2_Position_Latitude, Fix2_Position_Longitude) VALUES (1, 1, 0, 'PYE', 'SAU', 1, 6, 5, 17999, 1200, 0, 38.079658, -122.867694, 37.855306, -122.522833);
INSERT INTO AirwaySegments (Id, Type, UserModified, Fix1Identifier, Fix2Identifier, Airway_Id, NavFix1_Id, NavFix2_Id, TopAltitudeFt, BottomAltitudeFt, Direction, Fix1_Position_Latitude, Fix1_Position_Longitude, Fix2_Position_Latitude, Fix2_Position_Longitude) VALUES (2, 1, 0, 'SAU', 'SFO', 1, 5, 1, 17999, 1200, 0, 37.855306, -122.522833, 37.619497, -122.373897);
INSERT INTO AirwaySegments (Id, Type, UserModified, Fix1Identifier, Fix2Identifier, Airway_Id, NavFix1_Id, NavFix2_Id, TopAltitudeFt, BottomAltitudeFt, Direction, Fix1_Position_Latitude, Fix1_Position_Longitude, Fix2_Position_Latitude, Fix2_Position_Longitude) VALUES (3, 1, 0, 'SFO', 'OSI', 1, 1, 4, 17999, 1200, 0, 37.619497, -122.373897, 37.392511, -122.281306);

-- STAR SERFR4 into KSFO (common route; STARSegmentType 2) with its legs
INSERT INTO STARs (Id, Name, UserModified, STARSegmentType, Airport_Id, TransitionName) VALUES (1, 'SERFR4', 0, 2, 1, '');
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, STAR_Id) VALUES (1, 0, 'SERFR', 36.068, -121.3647, NULL, NULL, NULL, NULL, NULL, NULL, 0, 0, NULL, 8, 1);
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, STAR_Id) VALUES (2, 0, 'NRRLI', 36.4956, -121.6983, NULL, NULL, NULL, NULL, NULL, NULL, 0, 0, NULL, 9, 1);
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, STAR_Id) VALUES (3, 0, 'WWAVS', 36.7415, -121.8942, NULL, NULL, NULL, NULL, NULL, NULL, 0, 0, NULL, 10, 1);
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, STAR_Id) VALUES (4, 0, 'EPICK', 36.9508, -121.9519, 2, 10000, NULL, NULL, NULL, NULL, 0, 0, NULL, 11, 1);
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, STAR_Id) VALUES (5, 0, 'EDDYY', 37.3264, -122.0997, 1, 6000, NULL, 1, 240, NULL, 0, 0, NULL, 12, 1);
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, STAR_Id) VALUES (6, 0, 'SWELS', 37.3681, -122.1509, 2, 4700, NULL, NULL, NULL, NULL, 0, 0, NULL, 13, 1);
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, STAR_Id) VALUES (7, 0, 'MENLO', 37.4639, -122.1533, 1, 4000, NULL, 1, 230, NULL, 0, 0, NULL, 14, 1);

-- SID SSTIK4 from KSFO runways 28L/28R (runway transitions; SIDSegmentType 1) with their legs
-- SID/STAR leg Type in the numbering CreateFPRoute reads (0 a fix, 14 heading to an altitude)
INSERT INTO SIDs (Id, Name, UserModified, SIDSegmentType, Airport_Id, TransitionName) VALUES (1, 'SSTIK4', 0, 1, 1, '28L');
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, SID_Id) VALUES (8, 14, NULL, NULL, NULL, 2, 520, NULL, NULL, NULL, NULL, 0, 0, 284.0, NULL, 1);
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, SID_Id) VALUES (9, 0, 'SAU', 37.855306, -122.522833, NULL, NULL, NULL, NULL, NULL, NULL, 0, 0, NULL, 5, 1);
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, SID_Id) VALUES (10, 0, 'SSTIK', 37.9333, -123.05, 2, 10000, NULL, NULL, NULL, NULL, 0, 0, NULL, 17, 1);
INSERT INTO SIDs (Id, Name, UserModified, SIDSegmentType, Airport_Id, TransitionName) VALUES (2, 'SSTIK4', 0, 1, 1, '28R');
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, SID_Id) VALUES (11, 14, NULL, NULL, NULL, 2, 520, NULL, NULL, NULL, NULL, 0, 0, 284.0, NULL, 2);
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, SID_Id) VALUES (12, 0, 'SAU', 37.855306, -122.522833, NULL, NULL, NULL, NULL, NULL, NULL, 0, 0, NULL, 5, 2);
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, SID_Id) VALUES (13, 0, 'SSTIK', 37.9333, -123.05, 2, 10000, NULL, NULL, NULL, NULL, 0, 0, NULL, 17, 2);

-- ILS approach to runway 28L at KSFO (ApproachType 4 = ILS) with a transition from MENLO, final and missed approach legs
-- (its fixes are leg Type 0, a fix, as on the SID and STAR: the approach builder renames a Type 1 leg IF)
INSERT INTO FINALApproaches (Id, ApprName, RunwayName, ApprType, Runway_Id, Airport_Id, MissedApproachStartIndex) VALUES (1, 'I28L', '28L', 4, 4, 1, 3);
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, FINALApproach_Id) VALUES (14, 0, 'DUMBA', 37.534627, -122.167391, 2, 4000, NULL, NULL, NULL, NULL, 0, 0, NULL, 16, 1);
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, FINALApproach_Id) VALUES (15, 0, 'AXMUL', 37.568759, -122.251556, 1, 1800, NULL, NULL, NULL, NULL, 0, 0, NULL, 15, 1);
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, FINALApproach_Id, OverFlyWaypoint, MissedApprFix, MagCourse) VALUES (16, 0, 'RW28L', 37.611907, -122.358276, 1, 63, 1, 1, 0, 284.0);
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, FINALApproach_Id) VALUES (17, 9, NULL, NULL, NULL, 2, 3000, NULL, NULL, NULL, NULL, 0, 0, 284.0, NULL, 1);
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, FINALApproach_Id) VALUES (18, 0, 'SAU', 37.855306, -122.522833, 1, 4000, NULL, NULL, NULL, NULL, 0, 0, NULL, 5, 1);
INSERT INTO APPRTransitions (Id, Name, TransitionFixICAO, RunwayName, FINALApproach_Id, Airport_Id) VALUES (1, 'MENLO', 'MENLO', '28L', 1, 1);
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, APPRTransition_Id) VALUES (19, 0, 'MENLO', 37.4639, -122.1533, 2, 4000, NULL, NULL, NULL, NULL, 0, 0, NULL, 14, 1);
INSERT INTO TERP_Leg (Id, Type, Identifier, Latitude, Longitude, AltitudeConstraint, FirstAltitude, SecondAltitude, SpeedConstraint, FirstSpeed, SecondSpeed, OverFlyWaypoint, MissedApprFix, MagCourse, NavFix_Id, APPRTransition_Id) VALUES (20, 0, 'DUMBA', 37.534627, -122.167391, 2, 4000, NULL, NULL, NULL, NULL, 0, 0, NULL, 16, 1);

-- Gates at KSFO and KSJC (Name: "gate,airline codes"; Type = ParkingAreaType 10 Gate_Heavy, 9 Gate_Medium)
INSERT INTO Gates (Id, Name, Type, Airport_Id, Position_Latitude, Position_Longitude) VALUES (1, 'A1,UAL|DAL', 10, 1, 37.6142, -122.3925);
INSERT INTO Gates (Id, Name, Type, Airport_Id, Position_Latitude, Position_Longitude) VALUES (2, 'B20,AAL', 9, 1, 37.612, -122.389);
INSERT INTO Gates (Id, Name, Type, Airport_Id, Position_Latitude, Position_Longitude) VALUES (3, 'G91,UAL', 10, 1, 37.6165, -122.3935);
INSERT INTO Gates (Id, Name, Type, Airport_Id, Position_Latitude, Position_Longitude) VALUES (4, '15,SWA|UAL|AAL', 9, 3, 37.368014, -121.924587);

-- Taxi network (Type = TaxiPointType 1 Normal, 2 Hold_Short, 5 Parking; path Type = TaxiPathType 1 Taxi, 3 Parking; Width feet):
-- KSFO gate A1 by taxiway A south of the 01L/01R thresholds to the 28L holding point, and on by B to the 28R one;
-- KSJC exits of 30L and 30R by D across 30R to taxiway A and gate 15
INSERT INTO TaxiPoints (Id, Type, Name, ParkType, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (1, 5, 'A1', 10, 0, 1, 37.6142, -122.3925);
INSERT INTO TaxiPoints (Id, Type, Name, ParkType, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (2, 1, 'A', NULL, 0, 1, 37.6125, -122.3915);
INSERT INTO TaxiPoints (Id, Type, Name, ParkType, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (3, 1, 'A', NULL, 0, 1, 37.605, -122.385);
INSERT INTO TaxiPoints (Id, Type, Name, ParkType, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (4, 1, 'A', NULL, 0, 1, 37.604, -122.378);
INSERT INTO TaxiPoints (Id, Type, Name, ParkType, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (5, 1, 'A', NULL, 0, 1, 37.61064, -122.357756);
INSERT INTO TaxiPoints (Id, Type, Name, ParkType, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (6, 2, 'A', NULL, 0, 1, 37.611165, -122.358753);
INSERT INTO TaxiPoints (Id, Type, Name, ParkType, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (7, 1, 'B', NULL, 0, 1, 37.611378, -122.356965);
INSERT INTO TaxiPoints (Id, Type, Name, ParkType, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (8, 2, 'B', NULL, 0, 1, 37.612816, -122.357521);
INSERT INTO TaxiPoints (Id, Type, Name, ParkType, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (9, 1, 'D', NULL, 0, 3, 37.360955, -121.927967);
INSERT INTO TaxiPoints (Id, Type, Name, ParkType, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (10, 1, 'D', NULL, 0, 3, 37.363533, -121.924488);
INSERT INTO TaxiPoints (Id, Type, Name, ParkType, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (11, 1, 'A', NULL, 0, 3, 37.364669, -121.922955);
INSERT INTO TaxiPoints (Id, Type, Name, ParkType, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (12, 1, 'A', NULL, 0, 3, 37.367105, -121.925813);
INSERT INTO TaxiPoints (Id, Type, Name, ParkType, UserModified, Airport_Id, Position_Latitude, Position_Longitude) VALUES (13, 5, '15', 9, 0, 3, 37.368014, -121.924587);
INSERT INTO TaxiPaths (Id, Type, SurfaceType, Width, Name, UserModified, Airport_Id) VALUES (1, 3, 4, 75.0, NULL, 0, 1);
INSERT INTO TaxiPaths (Id, Type, SurfaceType, Width, Name, UserModified, Airport_Id) VALUES (2, 1, 4, 75.0, 'A', 0, 1);
INSERT INTO TaxiPaths (Id, Type, SurfaceType, Width, Name, UserModified, Airport_Id) VALUES (3, 1, 4, 75.0, 'A', 0, 1);
INSERT INTO TaxiPaths (Id, Type, SurfaceType, Width, Name, UserModified, Airport_Id) VALUES (4, 1, 4, 75.0, 'A', 0, 1);
INSERT INTO TaxiPaths (Id, Type, SurfaceType, Width, Name, UserModified, Airport_Id) VALUES (5, 1, 4, 75.0, 'A', 0, 1);
INSERT INTO TaxiPaths (Id, Type, SurfaceType, Width, Name, UserModified, Airport_Id) VALUES (6, 1, 4, 75.0, 'B', 0, 1);
INSERT INTO TaxiPaths (Id, Type, SurfaceType, Width, Name, UserModified, Airport_Id) VALUES (7, 1, 4, 75.0, 'B', 0, 1);
INSERT INTO TaxiPaths (Id, Type, SurfaceType, Width, Name, UserModified, Airport_Id) VALUES (8, 1, 0, 75.0, 'D', 0, 3);
INSERT INTO TaxiPaths (Id, Type, SurfaceType, Width, Name, UserModified, Airport_Id) VALUES (9, 1, 0, 75.0, 'D', 0, 3);
INSERT INTO TaxiPaths (Id, Type, SurfaceType, Width, Name, UserModified, Airport_Id) VALUES (10, 1, 0, 75.0, 'A', 0, 3);
INSERT INTO TaxiPaths (Id, Type, SurfaceType, Width, Name, UserModified, Airport_Id) VALUES (11, 3, 0, 75.0, NULL, 0, 3);
INSERT INTO TaxiPathTaxiPoint (TaxiPaths_Id, TaxiPoints_Id) VALUES (1, 1), (1, 2), (2, 2), (2, 3), (3, 3), (3, 4), (4, 4), (4, 5), (5, 5), (5, 6), (6, 5), (6, 7), (7, 7), (7, 8), (8, 9), (8, 10), (9, 10), (9, 11), (10, 11), (10, 12), (11, 12), (11, 13);
-- Taxiways are scenery data: only the base database keeps them (an airport of the current cycle takes the base one's, Airport.Init)
DELETE FROM TaxiPathTaxiPoint WHERE (SELECT file FROM pragma_database_list WHERE name = 'main') NOT LIKE '%Lib_Base.sqlite';
DELETE FROM TaxiPaths WHERE (SELECT file FROM pragma_database_list WHERE name = 'main') NOT LIKE '%Lib_Base.sqlite';
DELETE FROM TaxiPoints WHERE (SELECT file FROM pragma_database_list WHERE name = 'main') NOT LIKE '%Lib_Base.sqlite';
