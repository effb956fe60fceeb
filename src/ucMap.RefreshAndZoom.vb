Option Strict Off
Option Explicit On

Imports System
Imports System.ServiceModel
Imports GMap.NET
Imports GMap.NET.Internals
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET.WindowsForms.ToolTips


Partial Public Class ucMap
    Inherits System.Windows.Forms.UserControl

    Private gGPSRouteOverlay As GMapOverlay
    Private gAirportFAFOverlay As GMapOverlay
    Private gSyncContext As System.Windows.Forms.WindowsFormsSynchronizationContext
    Private gGpsRefresh As Boolean

#Region "Main Form Operations"
    Public Sub SetMouseZoomType()
        ' ViewCenter keeps the current center when zooming. MousePositionAndCenter zooms toward
        ' the cursor.
        If gStayCenteredOnZoom = True Then
            GMapSetMouseWheelZoomType(GMap1, GMap.NET.MouseWheelZoomType.ViewCenter)
        Else
            GMapSetMouseWheelZoomType(GMap1, GMap.NET.MouseWheelZoomType.MousePositionAndCenter)
        End If
    End Sub
    ''' <summary>
    ''' Calls code that refreshes the map in its own thread.
    ''' </summary>
    Public Sub RefreshMap()
        UpdateGMapNETRefresh()
    End Sub
    ''' <summary>
    ''' Contains the SynchronizationContext object associated with the thread in which this map control object runs.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property SynchContext() As System.Windows.Forms.WindowsFormsSynchronizationContext
        Get
            Return Me.gSyncContext
        End Get
        Set(ByVal value As System.Windows.Forms.WindowsFormsSynchronizationContext)
            Me.gSyncContext = value
        End Set
    End Property

#End Region

#Region "Map Refresh Events"
    Public Sub UIBindingSourceAction(Of T As BindingSource)(ByVal control As T, ByVal Action As Action(Of System.Windows.Forms.BindingSource))
        '*this line uses a generic type (Of T) to define an Action that takes a parameter that is a windows forms type that contains BindingSource as its base

        Me.SynchContext.Send(Sub(o)

                                 Action(control)
                             End Sub, Nothing)
    End Sub
    Public Sub UIAction(Of T As Control)(ByVal control As T, ByVal Action As Action(Of System.Windows.Forms.Control))

        Me.SynchContext.Send(Sub(o)
                                 'Here the Send call can be to the SynchContext.Send because we have passed in the SynchronizationContext for the Main UI thread
                                 Action(control)
                             End Sub, Nothing)
    End Sub 'uIAction(Of T)
    Private Delegate Sub UpdateGMapNETMarkerCtlDel(ByVal c As GeoPoint)
    Private Delegate Sub UpdateGMapNETRefreshCtlDel()
    Private Sub UpdateGMapNETMarker(c As GeoPoint)
        ' Invoke is synchronous, so a background caller waits until the marker is drawn on the UI
        ' thread.
        If Me.GMap1.InvokeRequired Then
            Dim d As New UpdateGMapNETMarkerCtlDel(AddressOf UpdateGMapNETMarker)
            Dim res = Me.GMap1.Invoke(d, New Object() {c})
        Else
            ' Without a handle the control cannot draw, so a call before creation or after
            ' disposal does nothing.
            If Me.GMap1.IsHandleCreated Then
                ' Old markers are cleared first, so the overlay only ever holds the one
                ' current-position arrow.
                GMapClearOverlayMarkers(GMap1, gGPSRouteOverlay)
                Dim marker = New GMap.NET.WindowsForms.Markers.GMarkerGoogle(New GMap.NET.PointLatLng(c.Latitude.Value, c.Longitude.Value), GMarkerGoogleType.arrow)
                GMapAddMarkerToOverlay(GMap1, Me.gGPSRouteOverlay, marker)
                Me.GMap1.Refresh()
            End If
        End If
    End Sub

    Private Sub UpdateGMapNETRefresh()
        If Me.GMap1.InvokeRequired Then
            Dim d As New UpdateGMapNETRefreshCtlDel(AddressOf UpdateGMapNETRefresh)
            Dim r As Object = Me.GMap1.Invoke(d)
        Else
            ' Map refreshes are skipped while AI traffic is refreshing. gGpsRefresh stops a nested
            ' call from refreshing again. Errors are only traced, never rethrown to the caller.
            If Not gAITrafficRefreshInProgress Then
                If Me.GMap1.IsHandleCreated Then
                    Try
                        If gGpsRefresh = False Then
                            gGpsRefresh = True
                            Me.GMap1.Refresh()
                        End If
                    Catch ex As Exception
                        Trace.WriteLine("Map Refresh Fail")
                        Trace.WriteLine(ex.ToString)
                    Finally
                        gGpsRefresh = False
                    End Try
                End If
            End If
        End If
    End Sub

#End Region

#Region "User Control Event Operations Social - not yet functional"
    Private Sub btnSearch_Click(sender As System.Object, e As System.EventArgs) Handles btnSearch.Click
        '*display mini pan to airport entered
        Dim frm As New dlgAlphaPad
        frm.Text = "Enter Airport ID"
        frm.Clear()
        frm.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        ' With Option Strict Off the Double result is rounded to an Integer. For example, a width
        ' of 300 places the pad 100 pixels right of this control.
        frm.Left = Me.Left + frm.Width / 3
        frm.Top = Me.Top + frm.Height / 2
        frm.TopMost = True
        If frm.ShowDialog() = DialogResult.OK Then
            ' Empty input leaves the button text and map unchanged. Input is upper-cased before
            ' lookup.
            If Not String.IsNullOrEmpty(frm.Value) Then
                Me.btnSearch.BotText = frm.Value.ToUpper
                LocateAirport(Me.btnSearch.BotText.Trim)
                Dim apt As Airport = FlightData.GetAirport(frm.Value.ToUpper, False, True)
                If Not apt Is Nothing Then
                    DisplayAirportDiagram(apt)
                End If
            End If
        End If
    End Sub
#End Region


#Region "User Control Event Operations Map Initialization"

#End Region

#Region "User Control Event Operations Zoom"
    Private Sub btnZoomIn_Click(sender As System.Object, e As System.EventArgs) Handles btnZoomIn.Click
        ' Zoom only changes while inside the map's min and max, so repeated clicks stop at the
        ' limits.
        If GMapGetZoom(GMap1) < GMapGetMaxZoom(GMap1) Then
            GMapIncrementZoom(GMap1)
        End If
    End Sub

    Private Sub btnZoomOut_Click(sender As System.Object, e As System.EventArgs) Handles btnZoomOut.Click
        If GMapGetZoom(GMap1) > GMapGetMinZoom(GMap1) Then
            GMapDecrementZoom(GMap1)
        End If
    End Sub

#End Region

#Region "User Control Event Operations - Modify Route"

    Private Sub btnShowAppr_Click(sender As System.Object, e As System.EventArgs) Handles btnShowAppr.Click
        ' Gold means the approach is shown. Hiding it removes final approach and missed approach
        ' waypoints from the route, STAR and approach lists, then rebuilds the route so the
        ' displayed plan matches.
        If Me.btnShowAppr.BackColor = Color.Gold Then
            'when not active, a button with gold background with a text Hide is displayed. Clicking the button makes the approach invisible and takes it off the flight plan. It can be added back in.
            Me.btnShowAppr.BackColor = Color.Black
            HideGPSApproach() 'note this also strips the appr points out of the flightplan as they are not relevant until their turn comes
            If Not gGPSFlightPlan Is Nothing Then
                If Not gGPSFlightPlan.Route Is Nothing Then
                    gGPSFlightPlan.Route.RemoveAll(Function(w) w.OwnerType = FPWptOwnerType.FinalApproachSeg OrElse
                                                                                w.OwnerType = FPWptOwnerType.MissedApproach)
                    If Not gGPSFlightPlan.ActiveSTARPlan Is Nothing Then
                        Dim cnt = gGPSFlightPlan.ActiveSTARPlan.ActiveWaypoints.RemoveAll(Function(w) w.OwnerType = FPWptOwnerType.FinalApproachSeg OrElse
                                                                                w.OwnerType = FPWptOwnerType.MissedApproach)
                    End If
                    If Not gGPSFlightPlan.ActiveApproachPlan Is Nothing Then
                        gGPSFlightPlan.ActiveApproachPlan.ActiveWaypoints.RemoveAll(Function(w) w.OwnerType = FPWptOwnerType.FinalApproachSeg OrElse
                                                                                w.OwnerType = FPWptOwnerType.MissedApproach)
                    End If
                    gGPSFlightPlan.BuildFPRoute(True)
                End If
            End If
        Else
            'when active, a button with black background with a text Hide in gold is displayed. Clicking the button makes the approach visible and adds it to the flight plan 
            If gAcft Is Nothing Then
                If Not gGPSFlightPlan Is Nothing Then _
                    gGPSFlightPlan.SetVectorStartPoint(False)
            End If
            If Not gAcft Is Nothing Then
                DisplayGPSApproach(Nothing, 0)
            Else
                DisplayAirportDiagram()
            End If
            Me.btnShowAppr.BackColor = Color.Gold
        End If
    End Sub

#End Region

#Region "GMap1 Event Operations"

#End Region

#Region "GMap1 Event Operations Display Maps & Markers"
    Private Sub DisplayAirportDiagram()
        Dim stdpen = System.Drawing.Color.Black
        Dim goldpen = System.Drawing.Color.Gold
        Dim FPbrush = System.Drawing.Brushes.Black
        If Not gGPSFlightPlan Is Nothing Then
            If gGPSFlightPlan.Type = FlightPlanType.IFR Then
                Dim plan As ApproachPlan
                Dim center As GeoPoint


                ' Without an active approach plan, the preferred approach is chosen from the last
                ' planned waypoint. The STAR is checked first, then the en-route waypoints, then
                ' the SID, and finally the route's first point. Last and First need non-empty
                ' lists.
                If gGPSFlightPlan.ActiveApproachPlan Is Nothing Then
                    Dim lastWpt As FPWpt
                    If Not gGPSFlightPlan.ActiveSTARPlan Is Nothing Then
                        lastWpt = gGPSFlightPlan.ActiveSTARPlan.ActiveWaypoints.Last
                        gGPSFlightPlan.DestinationAirport.IFRArrivalRunway = gGPSFlightPlan.ActiveSTARPlan.Runway
                    ElseIf gGPSFlightPlan.ActiveRouteWpts.Count > 0 Then
                        lastWpt = gGPSFlightPlan.ActiveRouteWpts.Last
                    ElseIf Not gGPSFlightPlan.ActiveSIDPlan Is Nothing Then
                        lastWpt = gGPSFlightPlan.ActiveSIDPlan.ActiveWaypoints.Last
                    Else
                        lastWpt = gGPSFlightPlan.Route.First
                    End If
                    ' The arrival runway is set up on demand because its Name is read on the next
                    ' step.
                    If gGPSFlightPlan.DestinationAirport.IFRArrivalRunway Is Nothing Then
                        gGPSFlightPlan.DestinationAirport.SetUpIFRArrivalOperations(gGPSFlightPlan, Nothing, False)
                    End If
                    plan = gGPSFlightPlan.DestinationAirport.GetPreferredApproachPlan(gGPSFlightPlan.DestinationAirport.IFRArrivalRunway.Name, lastWpt)
                Else
                    plan = gGPSFlightPlan.ActiveApproachPlan.Clone()
                End If
                ' Only an active approach plan gets a lead-in point. The vector start is set first
                ' when neither start waypoint exists.
                If Not gGPSFlightPlan.ActiveApproachPlan Is Nothing Then
                    If gGPSFlightPlan.ApprStartWpt Is Nothing AndAlso gGPSFlightPlan.VectorStartWpt Is Nothing Then
                        gGPSFlightPlan.SetVectorStartPoint(False)
                    End If
                    If gGPSFlightPlan.VectorStartWpt Is Nothing Then
                        '*get point lead-seconds distance (at most 220kts) before appr start point
                        center = gGPSFlightPlan.GetPointBeforeWpt(gGPSFlightPlan.ApprStartWpt, _
                             Math.Min(220, gGPSFlightPlan.PlanGrndSpeed) * gGPSFlightPlan.ApprStartLeadSeconds / 3600) 'calc centerpoint that is xx seconds away 
                        ' The clone shares its lists with the live approach plan, so the lead-in
                        ' point goes into copies that only the drawing sees.
                        plan.ActiveWaypoints = New List(Of FPWpt)(plan.ActiveWaypoints)
                        ' When the approach starts at a STAR waypoint or at the first approach
                        ' waypoint, the lead-in point goes in front of the whole approach list so
                        ' drawing begins there.
                        If gGPSFlightPlan.ApprStartWpt.OwnerType = FPWptOwnerType.STAR OrElse _
                                    Object.ReferenceEquals(gGPSFlightPlan.ActiveApproachPlan.ActiveWaypoints.First, gGPSFlightPlan.ApprStartWpt) Then
                            plan.ActiveWaypoints.Insert(0, New FPWpt With {.Position = center, .Identifier = APPRWAYPOINTCENTEREDID, .Via = ""})
                        Else

                            ' With no approach transition and the start inside the final approach
                            ' route, only the final approach is drawn, with the lead-in point just
                            ' before the start waypoint.
                            If plan.FinalApproachRoute.Contains(gGPSFlightPlan.ApprStartWpt) AndAlso
                                        gGPSFlightPlan.ActiveApproachPlan.ApproachTransition Is Nothing Then
                                Dim finalRoute As New List(Of FPWpt)(plan.FinalApproachRoute)
                                Dim idx = finalRoute.IndexOf(gGPSFlightPlan.ApprStartWpt)
                                finalRoute.Insert(idx, New FPWpt With {.Position = center, .Identifier = APPRWAYPOINTCENTEREDID, .Via = ""})
                                DrawGMapNETApproach(finalRoute, Me.gAirportFAFOverlay, stdpen, goldpen, 6, FPbrush)
                                Return
                            Else
                                ' The lead-in point goes just before the start waypoint in the
                                ' drawn approach list, or in front of the list when the start
                                ' waypoint (an en-route one) is not in it.
                                Dim idx = Math.Max(0, plan.ActiveWaypoints.IndexOf(gGPSFlightPlan.ApprStartWpt))
                                plan.ActiveWaypoints.Insert(idx, New FPWpt With {.Position = center, .Identifier = APPRWAYPOINTCENTEREDID, .Via = ""})
                            End If
                        End If
                        '*then used to fall into plotting the vector to lead in point
                        DrawGMapNETApproach(plan.ActiveWaypoints, Me.gAirportFAFOverlay, stdpen, goldpen, 6, FPbrush)
                        Return
                    Else
                        '*get point vector distance before Vector Wpt
                        center = gGPSFlightPlan.GetPointBeforeWpt(gGPSFlightPlan.VectorStartWpt,
                                 Math.Min(220, gGPSFlightPlan.PlanGrndSpeed) * gGPSFlightPlan.VectorStartLeadSeconds / 3600) 'calc centerpoint that is xx seconds away 
                        DisplayGPSApproach(center, 0)
                    End If
                ElseIf plan IsNot Nothing Then
                    ' The preferred approach plan is drawn as it is, without a lead-in point.
                    DrawGMapNETApproach(plan.ActiveWaypoints, Me.gAirportFAFOverlay, stdpen, goldpen, 6, FPbrush)
                End If
            End If
        End If
    End Sub
#End Region

#Region "GMap1 Event Operations Event Procedures"

#End Region

End Class
