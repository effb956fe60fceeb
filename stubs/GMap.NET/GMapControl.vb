' Stand-in for the GMap.NET map control, written from the program's own calls because the package registry here
' does not serve GMap.NET. A plain UserControl: it draws no tiles (a plain background), but its geometry is real:
' Web-Mercator with 256-pixel tiles at Zoom, centred at Position, so FromLocalToLatLng / FromLatLngToLocal are
' exact inverses and ViewArea is the area shown. It draws each visible overlay's polygons, routes and markers,
' pans with DragButton, zooms with the wheel, and raises the marker, route, zoom and position events the program
' handles from the matching mouse actions.
Imports System.Collections.Specialized
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports GMap.NET.MapProviders
Imports GMap.NET.ObjectModel

Namespace GMap.NET.WindowsForms

    Public Class GMapControl
        Inherits UserControl

        Private Const TileSize As Double = 256.0
        Private Const MaxLatitude As Double = 85.05112878
        Private Const ClickSlop As Integer = 3

        Private zoomValue As Double = 2
        Private positionValue As PointLatLng
        Private ReadOnly overlaysValue As New ObservableCollectionThreadSafe(Of GMapOverlay)

        ' Mouse state: map panning, click detection and the item under the mouse.
        Private isDraggingMap As Boolean
        Private dragStartMouse As Point
        Private dragStartCenter As PointF64
        Private mouseDownAt As Point
        Private movedSinceDown As Boolean
        Private hoverMarker As GMapMarker
        Private hoverRoute As GMapRoute

        ''' <summary>A map pixel position at the current zoom (doubles, so nothing is lost before rounding).</summary>
        Private Structure PointF64
            Public X As Double
            Public Y As Double
            Public Sub New(x As Double, y As Double)
                Me.X = x
                Me.Y = y
            End Sub
        End Structure

        Public Event OnMarkerClick(item As GMapMarker, e As MouseEventArgs)
        Public Event OnMarkerEnter(item As GMapMarker)
        Public Event OnMarkerLeave(item As GMapMarker)
        Public Event OnRouteClick(item As GMapRoute, e As MouseEventArgs)
        Public Event OnRouteEnter(item As GMapRoute)
        Public Event OnRouteLeave(item As GMapRoute)
        Public Event OnMapZoomChanged()
        Public Event OnPositionChanged(point As PointLatLng)

        Public Sub New()
            DoubleBuffered = True
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
            AddHandler overlaysValue.CollectionChanged, AddressOf OverlaysChanged
        End Sub

#Region "Settings"
        ''' <summary>Layers drawn in the order added.</summary>
        Public ReadOnly Property Overlays As ObservableCollectionThreadSafe(Of GMapOverlay)
            Get
                Return overlaysValue
            End Get
        End Property

        Public Property MinZoom As Integer = 2
        Public Property MaxZoom As Integer = 24

        ''' <summary>Zoom level, kept between MinZoom and MaxZoom; a change redraws and raises OnMapZoomChanged.</summary>
        Public Property Zoom As Double
            Get
                Return zoomValue
            End Get
            Set(value As Double)
                If value > MaxZoom Then value = MaxZoom
                If value < MinZoom Then value = MinZoom
                If value <> zoomValue Then
                    zoomValue = value
                    InvalidateMap()
                    RaiseEvent OnMapZoomChanged()
                End If
            End Set
        End Property

        ''' <summary>The map centre; a change redraws and raises OnPositionChanged.</summary>
        Public Property Position As PointLatLng
            Get
                Return positionValue
            End Get
            Set(value As PointLatLng)
                If Not value.Equals(positionValue) Then
                    positionValue = value
                    InvalidateMap()
                    RaiseEvent OnPositionChanged(value)
                End If
            End Set
        End Property

        ''' <summary>The tile source; kept only as a setting (no tiles are drawn).</summary>
        Public Property MapProvider As GMapProvider

        Public Property MouseWheelZoomType As MouseWheelZoomType = MouseWheelZoomType.MousePositionAndCenter
        Public Property MouseWheelZoomEnabled As Boolean = True
        Public Property DragButton As MouseButtons = MouseButtons.Right
        Public Property CanDragMap As Boolean = True

        ''' <summary>While True the program skips its own redraw requests.</summary>
        Public Property HoldInvalidation As Boolean

        Public Property MarkersEnabled As Boolean = True
        Public Property RoutesEnabled As Boolean = True
        Public Property PolygonsEnabled As Boolean = True

        ' Settings the designers set; they change nothing in the stand-in's drawing.
        Public Property Bearing As Single
        Public Property EmptyTileColor As Color = Color.Navy
        Public Property GrayScaleMode As Boolean
        Public Property NegativeMode As Boolean
        Public Property HelperLineOption As HelperLineOptions = HelperLineOptions.DontShow
        Public Property RetryLoadTile As Integer
        Public Property ScaleMode As ScaleModes = ScaleModes.[Integer]
        Public Property SelectedAreaFillColor As Color = Color.FromArgb(33, 65, 105, 225)
        Public Property ShowTileGridLines As Boolean
        Public Property LevelsKeepInMemmory As Integer = 5
#End Region

#Region "Projection"
        Private ReadOnly Property MapSizePixels As Double
            Get
                Return TileSize * Math.Pow(2, zoomValue)
            End Get
        End Property

        Private Function LatLngToPixel(p As PointLatLng) As PointF64
            Dim size As Double = MapSizePixels
            Dim lat As Double = Math.Max(-MaxLatitude, Math.Min(MaxLatitude, p.Lat))
            Dim sinLat As Double = Math.Sin(lat * Math.PI / 180.0)
            Dim x As Double = (p.Lng + 180.0) / 360.0 * size
            Dim y As Double = (0.5 - Math.Log((1 + sinLat) / (1 - sinLat)) / (4 * Math.PI)) * size
            Return New PointF64(x, y)
        End Function

        Private Function PixelToLatLng(px As Double, py As Double) As PointLatLng
            Dim size As Double = MapSizePixels
            Dim lng As Double = px / size * 360.0 - 180.0
            Dim n As Double = Math.PI - 2.0 * Math.PI * py / size
            Dim lat As Double = Math.Atan(Math.Sinh(n)) * 180.0 / Math.PI
            Return New PointLatLng(lat, lng)
        End Function

        ''' <summary>The geographic point under control pixel (x, y).</summary>
        Public Function FromLocalToLatLng(x As Integer, y As Integer) As PointLatLng
            Dim c = LatLngToPixel(positionValue)
            Return PixelToLatLng(c.X + x - Width \ 2, c.Y + y - Height \ 2)
        End Function

        ''' <summary>The control pixel showing point (the inverse of FromLocalToLatLng).</summary>
        Public Function FromLatLngToLocal(point As PointLatLng) As GPoint
            Dim c = LatLngToPixel(positionValue)
            Dim q = LatLngToPixel(point)
            Return New GPoint(CLng(Math.Round(q.X - c.X + Width \ 2)), CLng(Math.Round(q.Y - c.Y + Height \ 2)))
        End Function

        ''' <summary>The area shown: Lat/Lng at the top-left corner, widths down to the bottom-right corner.</summary>
        Public ReadOnly Property ViewArea As RectLatLng
            Get
                Dim tl = FromLocalToLatLng(0, 0)
                Dim br = FromLocalToLatLng(Width, Height)
                Return New RectLatLng(tl.Lat, tl.Lng, br.Lng - tl.Lng, tl.Lat - br.Lat)
            End Get
        End Property

        ''' <summary>
        ''' Centres the map on the routes of the overlay with this Id and picks the largest whole zoom that shows
        ''' them all. False when that overlay has no route points.
        ''' </summary>
        Public Function ZoomAndCenterRoutes(overlayId As String) As Boolean
            Dim pts As New List(Of PointLatLng)
            For Each o In overlaysValue.ToArray()
                If o IsNot Nothing AndAlso o.Id = overlayId Then
                    For Each r In o.Routes.ToArray()
                        If r IsNot Nothing AndAlso r.IsVisible Then pts.AddRange(r.Points)
                    Next
                End If
            Next
            If pts.Count = 0 Then Return False

            Dim north = pts.Max(Function(p) p.Lat)
            Dim south = pts.Min(Function(p) p.Lat)
            Dim west = pts.Min(Function(p) p.Lng)
            Dim east = pts.Max(Function(p) p.Lng)

            Dim saved = zoomValue
            Dim best As Integer = MinZoom
            For z As Integer = MaxZoom To MinZoom Step -1
                zoomValue = z
                Dim a = LatLngToPixel(New PointLatLng(north, west))
                Dim b = LatLngToPixel(New PointLatLng(south, east))
                If b.X - a.X <= Width AndAlso b.Y - a.Y <= Height Then
                    best = z
                    Exit For
                End If
            Next
            zoomValue = best
            Dim tl = LatLngToPixel(New PointLatLng(north, west))
            Dim brp = LatLngToPixel(New PointLatLng(south, east))
            Dim center = PixelToLatLng((tl.X + brp.X) / 2, (tl.Y + brp.Y) / 2)
            zoomValue = saved
            Zoom = best
            Position = center
            Return True
        End Function

        ''' <summary>Recomputes the marker's LocalPosition from its Position and redraws.</summary>
        Public Sub UpdateMarkerLocalPosition(marker As GMapMarker)
            If marker Is Nothing Then Return
            ComputeMarkerLocalPosition(marker)
            InvalidateMap()
        End Sub

        ''' <summary>Recomputes the route's LocalPoints from its Points and redraws.</summary>
        Public Sub UpdateRouteLocalPosition(route As GMapRoute)
            If route Is Nothing Then Return
            ComputeLocalPoints(route.Points, route.LocalPoints)
            InvalidateMap()
        End Sub

        Friend Sub ComputeMarkerLocalPosition(marker As GMapMarker)
            Dim p = FromLatLngToLocal(marker.Position)
            marker.LocalPosition = New Point(CInt(p.X) + marker.Offset.X, CInt(p.Y) + marker.Offset.Y)
        End Sub

        Friend Sub ComputeLocalPoints(points As List(Of PointLatLng), localPoints As List(Of GPoint))
            localPoints.Clear()
            For Each p In points
                localPoints.Add(FromLatLngToLocal(p))
            Next
        End Sub
#End Region

#Region "Drawing"
        Friend Sub InvalidateMap()
            If Not IsDisposed Then Invalidate()
        End Sub

        Private Sub OverlaysChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
            If e.NewItems IsNot Nothing Then
                For Each o As GMapOverlay In e.NewItems
                    If o IsNot Nothing Then o.Control = Me
                Next
            End If
            InvalidateMap()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            For Each o In overlaysValue.ToArray()
                If o IsNot Nothing AndAlso o.IsVisibile Then o.Render(g)
            Next
            ' The tooltip of the marker under the mouse.
            Dim m = hoverMarker
            If m IsNot Nothing AndAlso Not String.IsNullOrEmpty(m.ToolTipText) AndAlso m.IsVisible Then
                Dim textSize = TextRenderer.MeasureText(m.ToolTipText, Font)
                Dim box As New Rectangle(m.LocalPosition.X + m.Size.Width + 4, m.LocalPosition.Y, textSize.Width + 6, textSize.Height + 4)
                g.FillRectangle(Brushes.LightYellow, box)
                g.DrawRectangle(Pens.Gray, box)
                TextRenderer.DrawText(g, m.ToolTipText, Font, New Point(box.X + 3, box.Y + 2), Color.Black)
            End If
            MyBase.OnPaint(e)
        End Sub
#End Region

#Region "Mouse"
        ''' <summary>The topmost hit-testable marker under pt, or Nothing.</summary>
        Private Function MarkerAt(pt As Point) As GMapMarker
            If Not MarkersEnabled Then Return Nothing
            Dim ovs = overlaysValue.ToArray()
            For i As Integer = ovs.Length - 1 To 0 Step -1
                Dim o = ovs(i)
                If o Is Nothing OrElse Not o.IsVisibile Then Continue For
                Dim ms = o.Markers.ToArray()
                For j As Integer = ms.Length - 1 To 0 Step -1
                    Dim m = ms(j)
                    If m Is Nothing OrElse Not m.IsVisible OrElse Not m.IsHitTestVisible Then Continue For
                    ComputeMarkerLocalPosition(m)
                    If m.LocalArea.Contains(pt) Then Return m
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>The topmost hit-testable route under pt, or Nothing.</summary>
        Private Function RouteAt(pt As Point) As GMapRoute
            If Not RoutesEnabled Then Return Nothing
            Dim ovs = overlaysValue.ToArray()
            For i As Integer = ovs.Length - 1 To 0 Step -1
                Dim o = ovs(i)
                If o Is Nothing OrElse Not o.IsVisibile Then Continue For
                Dim rs = o.Routes.ToArray()
                For j As Integer = rs.Length - 1 To 0 Step -1
                    Dim r = rs(j)
                    If r Is Nothing OrElse Not r.IsVisible OrElse Not r.IsHitTestVisible Then Continue For
                    ComputeLocalPoints(r.Points, r.LocalPoints)
                    If r.IsInside(pt) Then Return r
                Next
            Next
            Return Nothing
        End Function

        Private Sub UpdateHover(pt As Point?)
            Dim m As GMapMarker = If(pt.HasValue, MarkerAt(pt.Value), Nothing)
            If m IsNot hoverMarker Then
                Dim old = hoverMarker
                hoverMarker = m
                If old IsNot Nothing Then
                    old.IsMouseOver = False
                    RaiseEvent OnMarkerLeave(old)
                End If
                If m IsNot Nothing Then
                    m.IsMouseOver = True
                    RaiseEvent OnMarkerEnter(m)
                End If
                InvalidateMap()
            End If
            Dim r As GMapRoute = If(pt.HasValue, RouteAt(pt.Value), Nothing)
            If r IsNot hoverRoute Then
                Dim old = hoverRoute
                hoverRoute = r
                If old IsNot Nothing Then RaiseEvent OnRouteLeave(old)
                If r IsNot Nothing Then RaiseEvent OnRouteEnter(r)
            End If
            Cursor = If(hoverMarker IsNot Nothing OrElse hoverRoute IsNot Nothing, Cursors.Hand, Cursors.Default)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            mouseDownAt = e.Location
            movedSinceDown = False
            ' Pressing on a marker leaves the map still, so the program can drag the marker instead.
            If CanDragMap AndAlso e.Button = DragButton AndAlso MarkerAt(e.Location) Is Nothing Then
                isDraggingMap = True
                dragStartMouse = e.Location
                dragStartCenter = LatLngToPixel(positionValue)
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            If e.Button <> MouseButtons.None AndAlso (Math.Abs(e.X - mouseDownAt.X) > ClickSlop OrElse Math.Abs(e.Y - mouseDownAt.Y) > ClickSlop) Then
                movedSinceDown = True
            End If
            If isDraggingMap Then
                Position = PixelToLatLng(dragStartCenter.X - (e.X - dragStartMouse.X), dragStartCenter.Y - (e.Y - dragStartMouse.Y))
            Else
                UpdateHover(e.Location)
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            If e.Button = DragButton Then isDraggingMap = False
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            If Not movedSinceDown Then
                Dim m = MarkerAt(e.Location)
                If m IsNot Nothing Then
                    RaiseEvent OnMarkerClick(m, e)
                Else
                    Dim r = RouteAt(e.Location)
                    If r IsNot Nothing Then RaiseEvent OnRouteClick(r, e)
                End If
            End If
            MyBase.OnMouseClick(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            If MouseWheelZoomEnabled AndAlso e.Delta <> 0 Then
                If MouseWheelZoomType = MouseWheelZoomType.MousePositionAndCenter Then
                    Position = FromLocalToLatLng(e.X, e.Y)
                End If
                Zoom = Math.Round(zoomValue) + Math.Sign(e.Delta)
            End If
            MyBase.OnMouseWheel(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            isDraggingMap = False
            UpdateHover(Nothing)
            MyBase.OnMouseLeave(e)
        End Sub
#End Region

    End Class

End Namespace
