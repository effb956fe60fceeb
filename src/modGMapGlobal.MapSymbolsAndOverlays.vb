' Holds the map's symbol bitmaps and overlay layers as module-level fields, so all map code draws
' with and adds to the same instances. Each field starts as Nothing until it is assigned, so code
' that reads one must run after that setup.
Imports GMap.NET.WindowsForms

''' <summary>
''' Map symbols, shared overlays and the cursor mode that the map control (ucMap) sets up once
''' and the map code reads.
''' </summary>
Partial Module modGMapGlobal

#Region "Map symbols"
    ''' <summary>
    ''' These bitmaps have no initializers, so each stays Nothing until it is loaded, and drawing
    ''' with one before then fails with a null reference.
    ''' </summary>
    Public gCompassRoseIcon As Bitmap
    Public gVORIcon As Bitmap
    Public gVORTACOutlineIcon As Bitmap
    Public gAirportVFRSingleRWMagenta As Bitmap
    Public gAirportVFRMultiRWBlue As Bitmap
    Public gAirportMultiLongRWBlue As Bitmap
    Public gAirportLongRWMagenta As Bitmap
    Public gNDBIcon As Bitmap
    Public gUpArrow_Gps_LightBlue As Bitmap
    Public gUpArrow_Gps_Black As Bitmap
    Public gairplane_Gold32 As Bitmap
    Public gairplane_Red32 As Bitmap
    Public gairplane_Blue32 As Bitmap
    Public gairplane_Gold16 As Bitmap
#End Region

#Region "Shared overlays"
    ''' <summary>
    ''' Each overlay is one shared object, so markers, routes or polygons that any code adds to it
    ''' or clears from it change that same layer everywhere it is shown.
    ''' </summary>
    Public gAPTOverlay As GMapOverlay
    Public gVORStaticOverlay As GMapOverlay
    Public gVORTACStaticOverlay As GMapOverlay
    Public gFixOverlay As GMapOverlay
    Public gAirwayOverlay As GMapOverlay
    Public gNDBStaticOverlay As GMapOverlay
    Public gCompassRoseObsOverlay As GMapOverlay
    Public gVORStaticObsOverlay As GMapOverlay
    Public gVORTACStaticObsOverlay As GMapOverlay
    Public gNDBStaticObsOverlay As GMapOverlay
    Public gPointerPlaneOverlay As GMapOverlay
    Public gAPTSatTraffic As GMapOverlay
    Public gAcftMapOverlay As GMapOverlay
    Public gSUAOverlay As GMapOverlay
    Public gCOMLineOverlay As GMapOverlay
    Public gLOIOverlay As GMapOverlay
    Public gOffRouteLineOverlay As GMapOverlay
    Public gRouteOverlay As GMapOverlay
    Public gRectanglesOverlay As GMapOverlay
    Public gCirclesOverlay As GMapOverlay
#End Region

    ''' <summary>
    ''' What a left drag on the map does.
    ''' </summary>
    Public gGMapCursorMode As GCursorMode = GCursorMode.Pan

End Module
