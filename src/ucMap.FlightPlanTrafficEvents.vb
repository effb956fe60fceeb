Imports GMap.NET
Imports GMap.NET.WindowsForms

''' <summary>
''' Handlers of the map control that pass global events on to the flight plan and AI traffic
''' display (ucMap.ContextMenuAndFlightPlan and ucMap.MapTypeAndInfoPanel).
''' </summary>
Partial Public Class ucMap
    Inherits UserControl

    Private Sub DefineFlightPlanOverlays()
        ExtendedRunwayCLOverlay = AddMapOverlay("extrwycl")
        MissedApprOverlay = AddMapOverlay("missedappr")
        ' The id is the name the plan's zoom (ZoomOnCurrentFlightPlan) and btnCenterRte centre on.
        FltPlanOverlay = AddMapOverlay(ConstantsP2A2021.gOverlays_FlightPlanOvl)
        FltPlanReshapeOverlay = AddMapOverlay("fltplanreshape")
        AISurfaceTrafficOverlay = AddMapOverlay("aisurface")
        FltPlanEdtMkrPrevPos = New List(Of PointLatLng)
        LghtBlue = My.Resources.airplaneLtBlue16
    End Sub

    Private Sub GPSFlightPlanChanged(NewFltPlan As FltPlan)
        ' The plan joins the map's plan list, so that RefreshFlightPlan makes it the current one, and
        ' its route and waypoints are drawn on the UI thread (the load worker raises this too).
        If NewFltPlan IsNot Nothing Then
            If Not bsFlightPlan.List.Contains(NewFltPlan) Then UIBindingSourceAction(Of BindingSource)(bsFlightPlan, Sub(bs) bs.Add(NewFltPlan))
            UIAction(Of Control)(Me, Sub(c) UpdateStatusOnNewGPSFlightPlan(NewFltPlan))
        End If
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

    ''' <summary>
    ''' Removes the drawn approach, whose transition point is then worked out again.
    ''' </summary>
    Private Sub ClearApproachTransInfo()
        HideGPSApproach()
    End Sub

    ''' <summary>
    ''' Draws the approach again from the given lead-in point and heading (Nothing and 0 let the
    ''' plan decide).
    ''' </summary>
    Private Sub RefreshApproachTransitionPt(centerPt As GeoPoint, centerHdg As Integer)
        HideGPSApproach()
        DisplayGPSApproach(centerPt, centerHdg)
    End Sub

    ''' <summary>
    ''' Moves the GPS position (TOD) arrow to Pos.
    ''' </summary>
    Private Sub SetMarkerToNewGPSPosition(Pos As GeoPoint)
        If Pos Is Nothing OrElse Pos.IsEmpty Then Exit Sub
        UpdateGMapNETMarker(Pos)
    End Sub

    Private Sub ClearGMapTrafficOverlay()
        GMapClearOverlay(GMap1, AISurfaceTrafficOverlay)
    End Sub

End Class
