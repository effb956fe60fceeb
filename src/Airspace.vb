''' <summary>
''' What the airspace lookups read from a centre's airspace: its controller, reference point and
''' boundary shape, all worked out from the stored boundary points and links.
''' </summary>
Partial Public Class Airspace

    ''' <summary>The controller that owns the airspace (the first linked one).</summary>
    Public ReadOnly Property ATCController As ATCController
        Get
            If ATCControllers Is Nothing Then Return Nothing
            Return ATCControllers.FirstOrDefault
        End Get
    End Property

    ''' <summary>The code of the owning centre, e.g. ZOA.</summary>
    Public ReadOnly Property ParentICAO As String
        Get
            Dim c = ATCController
            If c Is Nothing Then Return Nothing
            Return If(c.Code, c.ICAO)
        End Get
    End Property

    ''' <summary>The airspace kind (AirspaceType) as its classification; none when the type is not stored.</summary>
    Public ReadOnly Property Classifications As List(Of String)
        Get
            Dim l As New List(Of String)
            If Type.HasValue Then l.Add(CType(Type.Value, AirspaceType).ToString)
            Return l
        End Get
    End Property

    ''' <summary>The reference point: the centre of the boundary.</summary>
    Public ReadOnly Property Position As GeoPoint
        Get
            Return CenterPoint
        End Get
    End Property

    Public ReadOnly Property PolyCenter As GeoPoint
        Get
            Return CenterPoint
        End Get
    End Property

    ''' <summary>The boundary as a shape to test points against (X = latitude, Y = longitude).</summary>
    Public ReadOnly Property PolyShape As AirspaceShape
        Get
            Return New AirspaceShape(Me)
        End Get
    End Property

    Public Function IsPointInAirspaceBoundary(Pt As PointF) As Boolean
        Return IncludesPt(Pt)
    End Function

    ''' <summary>Builds the boundary, centre and shape once, so later look-ups only read them.</summary>
    Public Sub Init()
        Dim p = Polygon
        Dim c = CenterPoint
        Dim g = GrPathExtent
    End Sub

End Class

''' <summary>An airspace boundary as a shape: Contains tests a point (X = latitude, Y = longitude).</summary>
Public Class AirspaceShape
    Private ReadOnly mAirspace As Airspace
    Public Sub New(Space As Airspace)
        mAirspace = Space
    End Sub
    Public Function Contains(Pt As PointF) As Boolean
        Return mAirspace.IncludesPt(Pt)
    End Function
End Class
