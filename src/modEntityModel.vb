' Partial entity classes for airports, airspaces and airways. Airspace turns its boundary points
' into cached shapes: a closed map polygon, a closed latitude/longitude list, a centre point and a
' scaled graphics path used for point-in-area tests. Each shape is built on first read and kept,
' so later changes to BoundaryPoints are not reflected until a new instance is used. Airway
' exposes its identifier as its name.
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.CompilerServices
Partial Public Class Airport

    ''' <summary>
    ''' Signature for handlers that receive the new METAR when an airport's current weather changes.
    ''' </summary>
    Public Delegate Sub CurrentWeatherChangedEventHandler(NewMETAR As METAR)

    Public Delegate Sub PropertyChangedEventHandler(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)

End Class
Partial Public Class Airspace

    ''' <summary>
    ''' Both collections start empty so code can add to or loop over them on a new Airspace without
    ''' null checks.
    ''' </summary>
    Sub New()
        Me.BoundaryPoints = New HashSet(Of BoundaryPoint)
        Me.ATCControllers = New HashSet(Of ATCController)
    End Sub

    Public Property Id As Integer
    Public Property Radius As Single?
    Public Property Type As Integer?
    Public Property TopAltitude As Single?
    Public Property TopAltitudeType As Integer?
    Public Property BaseAltitude As Single?
    Public Property BaseAltitudeType As Integer?
    Public Property Name As String
    Public Property TopLeftPosition_Latitude As Single?
    Public Property TopLeftPosition_Longitude As Single?
    Public Property BotRightPosition_Latitude As Single?
    Public Property BotRightPosition_Longitude As Single?
    Public Property UserModified As Boolean?

    Public Property Airport_Id As Integer?
    Public Overridable Property BoundaryPoints As ICollection(Of BoundaryPoint)

    Public Overridable Property ATCControllers As ICollection(Of ATCController)

    Public ReadOnly Property Airport As Airport
        Get
            ' The airport is looked up by its Id converted to a string on each read; with no
            ' Airport_Id the result is Nothing.
            Return If(Airport_Id Is Nothing, Nothing, FlightData.GetAirport(CStr(Airport_Id.Value), False, True))
        End Get
    End Property

    Private _Polygon As List(Of PointF)
    Private _GMap_Polygon As GMap.NET.WindowsForms.GMapPolygon

    Public ReadOnly Property GMap_Polygon As GMap.NET.WindowsForms.GMapPolygon
        Get
            If _GMap_Polygon Is Nothing Then
                Dim Lst As New List(Of GMap.NET.PointLatLng)
                ' In the order they were stored, as Polygon below.
                For Each BndryPt As BoundaryPoint In Me.BoundaryPoints.OrderBy(Function(b) b.Id)
                    Dim PntLL As New GMap.NET.PointLatLng(BndryPt.Position_Latitude, BndryPt.Position_Longitude)
                    Lst.Add(PntLL)
                Next
                ' Appending the first point closes the ring; with no boundary points the polygon
                ' stays empty and unclosed.
                If Lst.Count > 0 Then Lst.Add(Lst.First)
                _GMap_Polygon = New GMap.NET.WindowsForms.GMapPolygon(Lst, Me.Name)
            End If
            Return _GMap_Polygon
        End Get
    End Property

    Public ReadOnly Property Polygon As List(Of PointF)
        Get
            If _Polygon Is Nothing Then
                Dim Lst As New List(Of PointF)
                ' The points in the order they were stored (by Id): the database gives a loaded
                ' collection in no set order, and a ring out of order crosses itself.
                For Each BndryPt As BoundaryPoint In Me.BoundaryPoints.OrderBy(Function(b) b.Id)
                    ' X holds latitude and Y holds longitude, and callers of IncludesPt must pass
                    ' points in that order.
                    Dim PntLL As New PointF(BndryPt.Position_Latitude, BndryPt.Position_Longitude)
                    Lst.Add(PntLL)
                Next
                If Lst.Count > 0 Then Lst.Add(Lst.First)
                _Polygon = Lst
            End If
            Return _Polygon
        End Get
    End Property


    Private _CenterPoint As GeoPoint

    Public Property CenterPoint As GeoPoint
        Get
            If _CenterPoint Is Nothing Then
                Dim LstPts As New List(Of PointF)
                ' Points without a position or with an empty one are left out, so they cannot pull
                ' the centre towards a default location.
                For Each BndPt As BoundaryPoint In Me.BoundaryPoints
                    If BndPt.Position Is Nothing Then Continue For
                    If BndPt.Position.IsEmpty Then Continue For
                    Dim PtF As New PointF(BndPt.Position_Latitude, BndPt.Position_Longitude)
                    LstPts.Add(PtF)
                Next
                Dim Centr As PointF = GetCentroid(LstPts)
                _CenterPoint = New GeoPoint(Centr.X, Centr.Y)
            End If
            Return _CenterPoint
        End Get
        Set(value As GeoPoint)
            ' A value set here replaces the computed centre and stops it from being recomputed.
            Me._CenterPoint = value
        End Set
    End Property

    Private ReadOnly Property GrPathExtent As Drawing2D.GraphicsPath
        Get
            If myGrPathExtent Is Nothing Then

                Dim lstPts As New List(Of Point)
                For Each p As PointF In Me.Polygon
                    ' Coordinates are multiplied by 1000 and rounded to integers, giving a grid of
                    ' 0.001 degree; for example latitude 51.4706 becomes 51471.
                    lstPts.Add(New Point(CInt(p.X * 1000), CInt(p.Y * 1000)))
                Next

                myGrPathExtent = New Drawing2D.GraphicsPath
                ' The path is built from Polygon, so it uses the same Id order and the same
                ' closing point.
                myGrPathExtent.AddPolygon(lstPts.ToArray)

            End If
            Return myGrPathExtent
        End Get
    End Property
    Private myGrPathExtent As Drawing2D.GraphicsPath = Nothing

    Public Function IncludesPt(Pt As PointF) As Boolean
        ' The test point is scaled and rounded in the same way as the path, so both use the same
        ' integer grid; a point within about 0.0005 degree of an edge may be judged either way.
        Dim p As New Point(CInt(Pt.X * 1000), CInt(Pt.Y * 1000))
        Return GrPathExtent.IsVisible(p)
    End Function

End Class
Partial Public Class Airway
    Sub New()
        Me.AirwaySegments = New HashSet(Of AirwaySegment)
    End Sub
    Public Property Id As Integer
    Public Property Identifier As String
    Public Property UserModified As Boolean?
    Public Overridable Property AirwaySegments As ICollection(Of AirwaySegment)
    Public ReadOnly Property Name As String
        Get
            ' The name is always the Identifier; there is no separate stored name.
            Return Identifier
        End Get
    End Property

End Class
