' Keeps the GMap overlays in step with gate and taxiway objects. Each object is drawn as a marker
' or route whose Tag is the object itself, so later lookups find it by reference. Gates live on
' GateOverlay, and taxi points and paths on TaxiwayOverlay. Markers are replaced by removing the
' one tagged with the same object and adding a new one, while routes are only recoloured with a
' 3-pixel pen. The lists decide between new and existing styles, and the select methods record the
' current point or path, move the matching binding source and paint it yellow.
Imports ADGV
Imports System.Data
Imports System.Data.SqlClient
Imports System.Linq
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports System.Drawing.Drawing2D


Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the gate markers; each marker's Tag is the Gate object it draws.
    ''' </summary>
    Private GateOverlay As GMapOverlay
    ''' <summary>
    ''' Holds taxi point markers and taxi path routes, each tagged with its TaxiPoint or TaxiPath.
    ''' </summary>
    Private TaxiwayOverlay As GMapOverlay

    ''' <summary>
    ''' Most recently selected point and path, set by GMapSelectSinglePoint and GMapSelectPath.
    ''' </summary>
    Private _TaxiPoint As TaxiPoint
    Private _TaxiPath As TaxiPath
    ''' <summary>
    ''' Points selected at least once; GMapSelectSinglePoint adds each point only once.
    ''' </summary>
    Private _TaxiPoints As New List(Of TaxiPoint)
    ''' <summary>
    ''' Paths registered through GMapAddToTPList; membership makes GMapUpdateTaxiwayPath paint a
    ''' path blue.
    ''' </summary>
    Private _TaxiPaths As New List(Of TaxiPath)
    ''' <summary>
    ''' Only read here, where membership switches a gate marker from red to pink.
    ''' </summary>
    Private _Gates As New List(Of Gate)

#Region "Initializers"

    ''' <summary>
    ''' Draws (or updates) a single gate
    ''' </summary>
    Private Sub GMapUpdateGate(plg As Gate)

        If plg Is Nothing Then Exit Sub

        Dim marker As GMarkerGoogle

        ' A gate not yet in _Gates gets a red marker, and a listed gate gets a pink dot. Both
        ' carry the gate as Tag so the next call can find and replace the marker.
        If Not _Gates.Contains(plg) Then   'new gate

            marker = New GMarkerGoogle(plg.PositionLatLon.Value, GMarkerGoogleType.red) _
            With {.ToolTipText = plg.GateName}
            marker.Tag = plg

        Else 'updating

            marker = New GMarkerGoogle(plg.PositionLatLon.Value, GMarkerGoogleType.pink_dot) _
            With {.ToolTipText = plg.GateName}
            marker.Tag = plg

        End If

        ' Lookup compares the Tag by reference; removing the old marker before adding the new one
        ' keeps one marker per gate object on the overlay.
        Dim oldMarker = GateOverlay.Markers.Where(Function(e) CType(e.Tag, Gate) Is plg).Select(Function(p) p).FirstOrDefault

        If oldMarker IsNot Nothing Then
            modGMapGlobal.GMapRemoveMarkerFromOverlay(GMap1, GateOverlay, oldMarker)
        End If

        modGMapGlobal.GMapAddMarkerToOverlay(GMap1, GateOverlay, marker)

    End Sub

    ''' <summary>
    ''' Draws (or updates) a single taxiway path
    ''' </summary>
    Private Sub GMapUpdateTaxiwayPath(plg As TaxiPath)

        ' Only recolours: if no route on TaxiwayOverlay is tagged with this path, nothing changes.
        Dim routeOver = TaxiwayOverlay.Routes.Where(Function(e) CType(e.Tag, TaxiPath) Is plg).Select(Function(p) p).FirstOrDefault

        If routeOver Is Nothing Then Exit Sub

        ' Blue marks paths already in _TaxiPaths; otherwise Type 2 is red and any other type is
        ' green. For example, an unlisted Type 2 path turns red, and after GMapAddToTPList the
        ' same call paints it blue.
        If _TaxiPaths.Contains(plg) Then   'existing path

            Dim routePen = Pens.Blue.Clone
            routePen.Width = 3
            routeOver.Stroke = routePen

        Else    'new path

            If plg.Type = 2 Then
                Dim routePen = Pens.Red.Clone
                routePen.Width = 3
                routeOver.Stroke = routePen
            Else
                Dim routePen = Pens.Green.Clone
                routePen.Width = 3
                routeOver.Stroke = routePen
            End If

        End If

    End Sub

    ''' <summary>
    ''' Draws (or updates) a single taxiway gate
    ''' </summary>
    Private Sub GMapUpdateSingleGate(plg As Gate)

        Dim marker As GMarkerGoogle

        ' Unlike GMapUpdateGate, the marker is red whatever _Gates holds.
        marker = New GMarkerGoogle(plg.PositionLatLon.Value, GMarkerGoogleType.red) _
             With {.ToolTipText = plg.GateName}
        marker.Tag = plg


        Dim oldMarker = GateOverlay.Markers.Where(Function(e) CType(e.Tag, Gate) Is plg).Select(Function(p) p).FirstOrDefault

        If oldMarker IsNot Nothing Then
            modGMapGlobal.GMapRemoveMarkerFromOverlay(GMap1, GateOverlay, oldMarker)
        End If

        modGMapGlobal.GMapAddMarkerToOverlay(GMap1, GateOverlay, marker)

    End Sub

    ''' <summary>
    ''' Draws (or updates) a single taxiway point(item)
    ''' </summary>
    Private Sub GMapUpdateTaxiwayPoint(plg As TaxiPoint)

        Dim marker As GMarkerGoogle

        ' Keeps the point's paths that also list the point among their own points; any match gives
        ' a big red stop marker, otherwise the point's Type picks the dot.
        Dim els = plg.TaxiPaths.Where(Function(e) e.TaxiPoints.Contains(plg)).Select(Function(p) p)
        If els.FirstOrDefault Is Nothing Then
            ' Type 2 shows an orange dot, and Type 4 a blue dot whose tooltip is the numeric Id
            ' instead of the Name.
            If plg.Type = 2 Then
                'Runway reference point
                marker = New GMarkerGoogle(plg.PositionLatLon.Value, GMarkerGoogleType.orange_dot) _
                With {.ToolTipText = plg.Name}
                marker.Tag = plg
            ElseIf plg.Type = 4 Then
                'Terminal reference point

                marker = New GMarkerGoogle(plg.PositionLatLon.Value, GMarkerGoogleType.blue_dot) _
                With {.ToolTipText = CStr(plg.Id)}
                marker.Tag = plg
            Else
                ' Any Type other than 2 or 4 falls through to a green dot.
                marker = New GMarkerGoogle(plg.PositionLatLon.Value, GMarkerGoogleType.green_dot) _
               With {.ToolTipText = plg.Name}
                marker.Tag = plg
            End If
        Else
            marker = New GMarkerGoogle(plg.PositionLatLon.Value, GMarkerGoogleType.red_big_stop) _
            With {.ToolTipText = plg.Name}
            marker.Tag = plg
        End If

        ' Tag is compared by reference without a cast, so markers tagged with other objects simply
        ' don't match.
        Dim oldMarker = TaxiwayOverlay.Markers.Where(Function(e) e.Tag Is plg).Select(Function(p) p).FirstOrDefault

        If oldMarker IsNot Nothing Then
            modGMapGlobal.GMapRemoveMarkerFromOverlay(GMap1, TaxiwayOverlay, oldMarker)
        End If

        modGMapGlobal.GMapAddMarkerToOverlay(GMap1, TaxiwayOverlay, marker)


    End Sub

    ''' <summary>
    ''' Resets the colour of a single taxiway path
    ''' </summary>
    Private Sub GMapSelectSinglePath(plg As TaxiPath)

        Dim routeOver = TaxiwayOverlay.Routes.Where(Function(e) CType(e.Tag, TaxiPath) Is plg).Select(Function(p) p).FirstOrDefault

        If routeOver IsNot Nothing Then
            If _TaxiPath Is routeOver Then Exit Sub
            ' Restores the unselected colour by type, red for Type 2 and green otherwise, without
            ' the blue used for listed paths.
            If plg.Type = 2 Then
                Dim routePen = Pens.Red.Clone
                routePen.Width = 3
                routeOver.Stroke = routePen
            Else
                Dim routePen = Pens.Green.Clone
                routePen.Width = 3
                routeOver.Stroke = routePen
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets  the  selected single taxiway point(item)
    ''' </summary>
    Private Sub GMapSelectSinglePoint(plg As TaxiPoint)

        _TaxiPoint = plg

        ' Moves the binding source's current item to the selected point.
        bsTaxiPoints.Position = bsTaxiPoints.IndexOf(plg)

        Dim marker As GMarkerGoogle
        ' The selected point becomes a yellow dot tooltipped with its Id, replacing any marker
        ' already tagged with the point.
        marker = New GMarkerGoogle(plg.PositionLatLon.Value, GMarkerGoogleType.yellow_dot) _
        With {.ToolTipText = CStr(plg.Id)}
        marker.Tag = plg

        Dim oldMarker = TaxiwayOverlay.Markers.Where(Function(e) e.Tag Is plg).Select(Function(p) p).FirstOrDefault

        If oldMarker IsNot Nothing Then
            modGMapGlobal.GMapRemoveMarkerFromOverlay(GMap1, TaxiwayOverlay, oldMarker)
        End If

        ' Added once only, so repeated selection leaves _TaxiPoints unchanged.
        If Not _TaxiPoints.Contains(plg) Then
            _TaxiPoints.Add(plg)
        End If


        modGMapGlobal.GMapAddMarkerToOverlay(GMap1, TaxiwayOverlay, marker)
    End Sub

    ''' <summary>
    ''' Sets a new selected taxiway path
    ''' </summary>
    Private Sub GMapSelectPath(plg As TaxiPath)

        _TaxiPath = plg
        ' Moves the binding source's current item to this path.
        bsTaxiPaths.Position = bsTaxiPaths.IndexOf(plg)

        Dim routeOver = TaxiwayOverlay.Routes.Where(Function(e) CType(e.Tag, TaxiPath) Is plg).Select(Function(p) p).FirstOrDefault

        If routeOver IsNot Nothing Then
            ' Yellow stays until another method, such as GMapSelectSinglePath or
            ' GMapUpdateTaxiwayPath, recolours the route.
            Dim routePen = Pens.Yellow.Clone
            routePen.Width = 3
            routeOver.Stroke = routePen
        End If

    End Sub

    ''' <summary>
    ''' Adds path to the _TaxiPaths List
    ''' </summary>
    Private Sub GMapAddToTPList(plg As TaxiPath)
        ' Added without a Contains check, so a second call lists the path twice; the route is then
        ' painted orange.
        _TaxiPaths.Add(plg)
        Dim els = TaxiwayOverlay.Routes.Where(Function(e) CType(e.Tag, TaxiPath) Is plg).Select(Function(p) p).FirstOrDefault

        If els IsNot Nothing Then
            Dim routePen = Pens.Orange.Clone
            routePen.Width = 3
            els.Stroke = routePen
        End If

    End Sub

#End Region

End Class
