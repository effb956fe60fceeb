' Stand-in for the GMap.NET map library (overlays, markers, routes, polygons), written from the program's own
' calls because the package registry here does not serve GMap.NET. Holds only what the program uses plus what
' drawing and mouse hit-testing need. A marker's LocalPosition is its Position projected onto the control,
' moved by Offset: the top-left corner of the Size rectangle that OnRender draws and the mouse hits.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports GMap.NET.ObjectModel

Namespace GMap.NET.ObjectModel

    ''' <summary>The collection type of Overlays, Markers, Routes and Polygons; changes are made under a lock.</summary>
    Public Class ObservableCollectionThreadSafe(Of T)
        Inherits ObservableCollection(Of T)

        Private ReadOnly syncRoot As New Object()

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            SyncLock syncRoot
                MyBase.InsertItem(index, item)
            End SyncLock
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            SyncLock syncRoot
                MyBase.RemoveItem(index)
            End SyncLock
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            SyncLock syncRoot
                MyBase.SetItem(index, item)
            End SyncLock
        End Sub

        Protected Overrides Sub ClearItems()
            SyncLock syncRoot
                MyBase.ClearItems()
            End SyncLock
        End Sub
    End Class

End Namespace

Namespace GMap.NET.WindowsForms

    Public Enum HelperLineOptions
        DontShow
    End Enum

    Public Enum ScaleModes
        [Integer]
    End Enum

    ''' <summary>A layer of markers, routes and polygons, drawn in the order the layers were added to the control.</summary>
    Public Class GMapOverlay
        Private visibleValue As Boolean = True
        Private controlValue As GMapControl

        Public Sub New(id As String)
            Me.Id = id
            AddHandler Markers.CollectionChanged, AddressOf ItemsChanged
            AddHandler Routes.CollectionChanged, AddressOf ItemsChanged
            AddHandler Polygons.CollectionChanged, AddressOf ItemsChanged
        End Sub

        Public Property Id As String

        Public ReadOnly Property Markers As New ObservableCollectionThreadSafe(Of GMapMarker)
        Public ReadOnly Property Routes As New ObservableCollectionThreadSafe(Of GMapRoute)
        Public ReadOnly Property Polygons As New ObservableCollectionThreadSafe(Of GMapPolygon)

        ''' <summary>Whether the overlay is drawn and hit-tested (the name keeps the library's spelling).</summary>
        Public Property IsVisibile As Boolean
            Get
                Return visibleValue
            End Get
            Set(value As Boolean)
                If visibleValue <> value Then
                    visibleValue = value
                    If controlValue IsNot Nothing Then controlValue.InvalidateMap()
                End If
            End Set
        End Property

        ''' <summary>The control whose Overlays hold this overlay.</summary>
        Public Property Control As GMapControl
            Get
                Return controlValue
            End Get
            Friend Set(value As GMapControl)
                controlValue = value
            End Set
        End Property

        ''' <summary>Removes every marker, route and polygon.</summary>
        Public Sub Clear()
            Markers.Clear()
            Routes.Clear()
            Polygons.Clear()
        End Sub

        Private Sub ItemsChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
            If e.NewItems IsNot Nothing Then
                For Each item As Object In e.NewItems
                    If TypeOf item Is GMapMarker Then
                        DirectCast(item, GMapMarker).Overlay = Me
                    ElseIf TypeOf item Is GMapRoute Then
                        DirectCast(item, GMapRoute).Overlay = Me
                    ElseIf TypeOf item Is GMapPolygon Then
                        DirectCast(item, GMapPolygon).Overlay = Me
                    End If
                Next
            End If
            If controlValue IsNot Nothing Then controlValue.InvalidateMap()
        End Sub

        ''' <summary>Draws polygons, then routes, then markers, each at its current local position.</summary>
        Friend Sub Render(g As Graphics)
            Dim c = controlValue
            If c Is Nothing Then Return
            If c.PolygonsEnabled Then
                For Each p In Polygons.ToArray()
                    If p IsNot Nothing AndAlso p.IsVisible Then
                        c.ComputeLocalPoints(p.Points, p.LocalPoints)
                        SafeRender(Sub() p.OnRender(g))
                    End If
                Next
            End If
            If c.RoutesEnabled Then
                For Each r In Routes.ToArray()
                    If r IsNot Nothing AndAlso r.IsVisible Then
                        c.ComputeLocalPoints(r.Points, r.LocalPoints)
                        SafeRender(Sub() r.OnRender(g))
                    End If
                Next
            End If
            If c.MarkersEnabled Then
                For Each m In Markers.ToArray()
                    If m IsNot Nothing AndAlso m.IsVisible Then
                        c.ComputeMarkerLocalPosition(m)
                        SafeRender(Sub() m.OnRender(g))
                    End If
                Next
            End If
        End Sub

        ''' <summary>A failing item is skipped for this frame; the rest of the map still draws.</summary>
        Private Shared Sub SafeRender(render As Action)
            Try
                render()
            Catch ex As Exception
                Trace.WriteLine("GMapOverlay render: " & ex.Message)
            End Try
        End Sub
    End Class

    ''' <summary>Base of all markers. Subclasses draw themselves in OnRender at LocalPosition.</summary>
    Public MustInherit Class GMapMarker
        Implements IDisposable

        Private positionValue As PointLatLng
        Private localPositionValue As Point
        Private overlayValue As GMapOverlay
        Private mouseOverValue As Boolean

        Protected Sub New(pos As PointLatLng)
            positionValue = pos
        End Sub

        ''' <summary>Where the marker stands. Setting it moves the marker on the map at once.</summary>
        Public Property Position As PointLatLng
            Get
                Return positionValue
            End Get
            Set(value As PointLatLng)
                positionValue = value
                Dim c = If(overlayValue Is Nothing, Nothing, overlayValue.Control)
                If c IsNot Nothing Then c.UpdateMarkerLocalPosition(Me)
            End Set
        End Property

        ''' <summary>Top-left corner of the marker on the control: the projected Position plus Offset.</summary>
        Public Property LocalPosition As Point
            Get
                Return localPositionValue
            End Get
            Friend Set(value As Point)
                localPositionValue = value
            End Set
        End Property

        ''' <summary>Shift of the drawn rectangle from the projected Position, in pixels.</summary>
        Public Property Offset As Point

        ''' <summary>Size of the drawn and clickable rectangle, in pixels.</summary>
        Public Property Size As Size

        Public Property Overlay As GMapOverlay
            Get
                Return overlayValue
            End Get
            Friend Set(value As GMapOverlay)
                overlayValue = value
            End Set
        End Property

        Public Property Tag As Object
        Public Property IsVisible As Boolean = True
        Public Property IsHitTestVisible As Boolean = True

        ''' <summary>Text shown beside the marker while the mouse is over it.</summary>
        Public Property ToolTipText As String

        Public Property IsMouseOver As Boolean
            Get
                Return mouseOverValue
            End Get
            Friend Set(value As Boolean)
                mouseOverValue = value
            End Set
        End Property

        ''' <summary>The rectangle the mouse hits.</summary>
        Friend ReadOnly Property LocalArea As Rectangle
            Get
                Return New Rectangle(localPositionValue, Size)
            End Get
        End Property

        Public Overridable Sub OnRender(g As Graphics)
        End Sub

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A polyline through Points, drawn with Stroke.</summary>
    Public Class GMapRoute
        Implements IDisposable

        Public Sub New(points As IEnumerable(Of PointLatLng), name As String)
            If points IsNot Nothing Then Me.Points.AddRange(points)
            Me.Name = name
        End Sub

        Public ReadOnly Property Points As New List(Of PointLatLng)

        ''' <summary>Points projected onto the control (filled before each draw and hit test).</summary>
        Public ReadOnly Property LocalPoints As New List(Of GPoint)

        Public Property Name As String
        Public Property Tag As Object
        Public Property IsVisible As Boolean = True

        ''' <summary>Routes take no mouse events unless this is set.</summary>
        Public Property IsHitTestVisible As Boolean = False

        ''' <summary>The pen; each route has its own, so its Color and Width may be changed in place.</summary>
        Public Property Stroke As Pen = New Pen(Color.FromArgb(144, Color.MidnightBlue), 5)

        Private overlayValue As GMapOverlay
        Public Property Overlay As GMapOverlay
            Get
                Return overlayValue
            End Get
            Friend Set(value As GMapOverlay)
                overlayValue = value
            End Set
        End Property

        Public Overridable Sub OnRender(g As Graphics)
            If LocalPoints.Count < 2 OrElse Stroke Is Nothing Then Return
            g.DrawLines(Stroke, LocalPoints.Select(Function(p) New Point(CInt(p.X), CInt(p.Y))).ToArray())
        End Sub

        ''' <summary>True when pt lies within the stroke (plus a few pixels) of a segment.</summary>
        Friend Function IsInside(pt As Point) As Boolean
            Dim tolerance As Double = 3 + If(Stroke Is Nothing, 1, Math.Max(1, Stroke.Width / 2))
            For i As Integer = 0 To LocalPoints.Count - 2
                If DistanceToSegment(pt, LocalPoints(i), LocalPoints(i + 1)) <= tolerance Then Return True
            Next
            Return False
        End Function

        Private Shared Function DistanceToSegment(p As Point, a As GPoint, b As GPoint) As Double
            Dim dx As Double = b.X - a.X
            Dim dy As Double = b.Y - a.Y
            Dim len2 As Double = dx * dx + dy * dy
            Dim t As Double = 0
            If len2 > 0 Then t = Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / len2))
            Dim cx As Double = a.X + t * dx
            Dim cy As Double = a.Y + t * dy
            Return Math.Sqrt((p.X - cx) ^ 2 + (p.Y - cy) ^ 2)
        End Function

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A closed area through Points, filled with Fill and outlined with Stroke.</summary>
    Public Class GMapPolygon
        Implements IDisposable

        Public Sub New(points As IEnumerable(Of PointLatLng), name As String)
            If points IsNot Nothing Then Me.Points.AddRange(points)
            Me.Name = name
        End Sub

        Public ReadOnly Property Points As New List(Of PointLatLng)
        Public ReadOnly Property LocalPoints As New List(Of GPoint)
        Public Property Name As String
        Public Property Tag As Object
        Public Property IsVisible As Boolean = True
        Public Property Stroke As Pen = New Pen(Color.FromArgb(155, Color.MidnightBlue), 1)
        Public Property Fill As Brush = New SolidBrush(Color.FromArgb(60, Color.AliceBlue))

        Private overlayValue As GMapOverlay
        Public Property Overlay As GMapOverlay
            Get
                Return overlayValue
            End Get
            Friend Set(value As GMapOverlay)
                overlayValue = value
            End Set
        End Property

        Public Overridable Sub OnRender(g As Graphics)
            If LocalPoints.Count < 3 Then Return
            Dim pts = LocalPoints.Select(Function(p) New Point(CInt(p.X), CInt(p.Y))).ToArray()
            If Fill IsNot Nothing Then g.FillPolygon(Fill, pts)
            If Stroke IsNot Nothing Then g.DrawPolygon(Stroke, pts)
        End Sub

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace GMap.NET.WindowsForms.Markers

    Public Enum GMarkerGoogleType
        arrow
        blue_dot
        blue_small
        green_dot
        green_small
        lightblue_dot
        lightblue_pushpin
        orange_dot
        orange_small
        pink_dot
        purple_dot
        red
        red_big_stop
        red_dot
        red_pushpin
        red_small
        yellow_dot
    End Enum

    ''' <summary>
    ''' A plain coloured marker centred on its position: a dot (smaller for *_small, larger for red and
    ''' red_big_stop), or a triangle for arrow. The colour comes from the type's name.
    ''' </summary>
    Public Class GMarkerGoogle
        Inherits GMapMarker

        Private ReadOnly typeValue As GMarkerGoogleType
        Private ReadOnly fillColor As Color

        Public Sub New(p As PointLatLng, type As GMarkerGoogleType)
            MyBase.New(p)
            typeValue = type
            Dim name As String = type.ToString()
            Dim side As Integer = 12
            If name.EndsWith("_small") Then
                side = 8
            ElseIf name = "red" OrElse name = "red_big_stop" OrElse name = "arrow" Then
                side = 16
            End If
            Size = New Size(side, side)
            Offset = New Point(-side \ 2, -side \ 2)
            Select Case name.Split("_"c)(0)
                Case "yellow" : fillColor = Color.Yellow
                Case "pink" : fillColor = Color.HotPink
                Case "blue" : fillColor = Color.Blue
                Case "lightblue" : fillColor = Color.LightSkyBlue
                Case "orange" : fillColor = Color.Orange
                Case "green" : fillColor = Color.LimeGreen
                Case "purple" : fillColor = Color.MediumPurple
                Case Else : fillColor = Color.Red
            End Select
        End Sub

        Public ReadOnly Property Type As GMarkerGoogleType
            Get
                Return typeValue
            End Get
        End Property

        Public Overrides Sub OnRender(g As Graphics)
            Dim r As New Rectangle(LocalPosition, Size)
            Using b As New SolidBrush(fillColor)
                If typeValue = GMarkerGoogleType.arrow Then
                    Dim tri As Point() = {New Point(r.Left, r.Top), New Point(r.Right, r.Top), New Point(r.Left + r.Width \ 2, r.Bottom)}
                    g.FillPolygon(b, tri)
                    g.DrawPolygon(Pens.Black, tri)
                Else
                    g.FillEllipse(b, r)
                    g.DrawEllipse(Pens.Black, r)
                End If
            End Using
        End Sub
    End Class

End Namespace
