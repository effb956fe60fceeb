Imports System.ComponentModel
Imports System.Windows.Forms
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

' The map's fields and the members the rest of the control calls.
Partial Public Class ucMap
    Inherits System.Windows.Forms.UserControl

    Private LghtGreen As System.Drawing.Bitmap
    Private LghtBlue As System.Drawing.Bitmap

    Private ExtendedRunwayCLOverlay As GMapOverlay
    Private MissedApprOverlay As GMapOverlay
    Private FltPlanOverlay As GMapOverlay
    Private FltPlanReshapeOverlay As GMapOverlay
    Private AISurfaceTrafficOverlay As GMapOverlay
    Private FltPlanEdtMkrPrevPos As List(Of PointLatLng)
    Private FltPlanEditMarker1 As GMapMarker
    Private ContextMenuTarget As Object
    Friend Shared UserFixCounter As Integer

    Private Sub OnGPSFlightPlanChanged(fp As FltPlan)
        If btnShowAppr.BackColor <> Color.Black Then
            RefreshApproachTransitionPt(Nothing, 0)
        End If

    End Sub

    Private Sub FlightInstance_CurrentGPSFPPosUpdate(Pos As GeoPoint)
        SetMarkerToNewGPSPosition(Pos)
    End Sub

    Public Sub RefreshFlightPlan(ByVal CurFltPlan As FltPlan)
        If CurFltPlan Is Nothing Then
            ' Nothing clears the selection instead of keeping the last plan current.
            Me.bsFlightPlan.Position = -1

        Else
            ' Identity, not equality, decides whether to reposition. If the plan is not in the
            ' list, IndexOf gives -1.
            If Not Object.ReferenceEquals(Me.bsFlightPlan.Current, CurFltPlan) Then
                Me.UIBindingSourceAction(Of BindingSource)(Me.bsFlightPlan, Sub(bs) bs.Position = CType(bs.List, System.ComponentModel.BindingList(Of FltPlan)).IndexOf(CurFltPlan))
            End If
            Me.UIBindingSourceAction(Of BindingSource)(bsFlightPlan, Sub(bs) bs.ResetBindings(False))
        End If
    End Sub

    Private Sub UpdateAITrafficMarkerPosition(CurSimAcft As simAIAcft)
        Dim theMarker As GMapMarkerX = CurSimAcft.Marker
        ' Aircraft without a marker have none to move.
        If theMarker Is Nothing Then Exit Sub
        theMarker.Pos = CurSimAcft.Position
        theMarker.Bearing = CurSimAcft.HeadingTrue
        GMapUpdateMarkerLocalPosition(GMap1, theMarker)
    End Sub

    Private Sub UpdateMarkerWithBestBmp(CurSimAcft As simAIAcft)
        Dim simAcftNewImage As Object
        ' Ground traffic uses the blue image and airborne traffic the green one. New markers start
        ' blue because only ground traffic is queued.
        simAcftNewImage = IIf(CurSimAcft.OnGround, LghtBlue, LghtGreen)
        CurSimAcft.Marker.MarkerImage = CType(simAcftNewImage, Image)
        GMapUpdate(GMap1)
    End Sub

    Private Sub AddAITrafficToOverlays()
        ' Layout is suspended while markers are added in bulk and resumed before the single map
        ' update.
        UIAction(GMap1, Sub(c) c.SuspendLayout())

        ' Every aircraft on the ground (parked, taxiing or crossing) gets a marker, on the overlay
        ' RemoveAIGroundMarkers takes it off again when the aircraft leaves.
        For Each CurSimAcft As simAIAcft In gNewGroundTraffic.Where(Function(Acft) Acft.Type <> AITrafficType.Airborne)
            Dim mk As New GMapMarkerX(CurSimAcft.Position.GMapPoint, LghtBlue, 14, CurSimAcft.HeadingTrue)
            CurSimAcft.Marker = mk
            mk.Tag = CurSimAcft

            AddHandler CurSimAcft.AITrafficPositionChanged, AddressOf UpdateAITrafficMarkerPosition
            AddHandler CurSimAcft.AITrafficAirborneChanged, AddressOf UpdateMarkerWithBestBmp
            GMapAddMarkerToOverlay(GMap1, gOverlayAiGndAcft, mk)

        Next

        UIAction(GMap1, Sub(c) c.ResumeLayout())

        GMapUpdate(GMap1)
        ' Clearing the queue after the loop means each aircraft gets one marker and one pair of
        ' handlers. Running the loop again over the same list would add duplicate markers and
        ' attach the handlers twice.
        gNewGroundTraffic.Clear()

    End Sub

End Class
