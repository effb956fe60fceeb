Imports GMap.NET
Imports GMap.NET.WindowsForms

''' <summary>
''' Handlers of the map control that pass global events on to the flight plan and AI traffic
''' display (ucMap.7 and ucMap.8).
''' </summary>
Partial Public Class ucMap
    Inherits UserControl

    Private Sub DefineFlightPlanOverlays()
        ExtendedRunwayCLOverlay = AddMapOverlay("extrwycl")
        MissedApprOverlay = AddMapOverlay("missedappr")
        ' The id is the name btnCenterRte zooms to (GMapZoomAndCenterRoutes).
        FltPlanOverlay = AddMapOverlay("Center Routes")
        FltPlanReshapeOverlay = AddMapOverlay("fltplanreshape")
        AISurfaceTrafficOverlay = AddMapOverlay("aisurface")
        FltPlanEdtMkrPrevPos = New List(Of PointLatLng)
        LghtBlue = My.Resources.airplaneLtBlue16
    End Sub

    Private Sub GPSFlightPlanChanged(NewFltPlan As FltPlan)
        If NewFltPlan IsNot Nothing Then UpdateStatusOnNewGPSFlightPlan(NewFltPlan)
        OnGPSFlightPlanChanged(NewFltPlan)
    End Sub

    Private Sub GPSTODPositionChanged(Pos As GeoPoint)
        FlightInstance_CurrentGPSFPPosUpdate(Pos)
    End Sub

    Private Sub HandleAIGroundTrafficAdded()
        AddAITrafficToOverlays()
    End Sub

    Private Sub HandleAIGroundTrafficRemoved()
        RemoveAIGroundMarkers()
    End Sub

    Private Sub HandleAIAirborneTrafficAdded()
        AddAIAirborneMarkers()
    End Sub

    Private Sub HandleAIAirborneTrafficRemoved()
        RemoveAIAirborneMarkers()
    End Sub

End Class
