''' <summary>
''' Models an airport taxi path as a set of taxi points, with geometry queries run against the first
''' two points. The geometry queries are abeam test, off-centreline and nearest-point distances,
''' headings and length. Points and scalar fields come from a SerializablePath. MidPoint is worked
''' out once and cached, and RwyName uses it together with the owning Airport's runways to pick a
''' runway name. SerializablePath flattens a path back for XML, with the Airport reduced to its ICAO
''' code.
''' </summary>
Public Class TaxiPath

    Sub New()
        TaxiPoints = New HashSet(Of TaxiPoint)
    End Sub

    Sub New(Pth As SerializablePath)
        TaxiPoints = New HashSet(Of TaxiPoint)
        Me.Id = Pth.Id
        Me.Airport_Id = Pth.Airport_Id
        Me.Type = Pth.Type
        Me.SurfaceType = Pth.SurfaceType
        Me.Width = Pth.Width
        Me.WeightLimit = Pth.WeightLimit
        Me.Name = Pth.Name
        Me.UserModified = Pth.UserModified
        For Each Tp In Pth.TaxiPts
            Dim NewTp As New TaxiPoint(Tp)
            TaxiPoints.Add(NewTp)
        Next

    End Sub

    ''' <summary>
    ''' True only when both paths have at least two points and their first two points match, in the
    ''' same or the swapped order, so a path and its reverse count as equal.
    ''' </summary>
    Public Function Matches(obj As TaxiPath)
        If TaxiPoints.Count < 2 OrElse obj.TaxiPoints.Count < 2 Then Return False
        Return (TaxiPoints(0).Matches(obj.TaxiPoints(0)) AndAlso TaxiPoints(1).Matches(obj.TaxiPoints(1))) OrElse (TaxiPoints(1).Matches(obj.TaxiPoints(0)) AndAlso TaxiPoints(0).Matches(obj.TaxiPoints(1)))
    End Function

    ''' <summary>
    ''' Takes the smallest value each point's Position returns for Pos. An empty path makes Min
    ''' throw, unlike MinDistanceFromEnd.
    ''' </summary>
    Function DistanceNM(Pos As GeoPoint) As Single
        Return TaxiPoints.Min(Function(x) x.Position(Pos))
    End Function

    ReadOnly Property PositionAbeamPath(Pt1 As TaxiPoint, Pt2 As TaxiPoint, Pos As GeoPoint) As Boolean
        Get
            If Pt1 Is Nothing OrElse Pt1.Position.IsEmpty OrElse Pt2 Is Nothing OrElse Pt2.Position.IsEmpty OrElse Pos Is Nothing OrElse Pos.IsEmpty Then Return False
            Dim Brng As Integer = Geo.GetMagneticCourseDegrees(Pt1.Position, Pt2.Position, IIf(Not Airport.MagVar.HasValue, 0, Airport.MagVar))
            Dim Pt1Brng As Integer = Geo.GetMagneticCourseDegrees(Pos, Pt1.Position, IIf(Not Airport.MagVar.HasValue, 0, Airport.MagVar))
            Dim Pt2Brng As Integer = Geo.GetMagneticCourseDegrees(Pos, Pt2.Position, IIf(Not Airport.MagVar.HasValue, 0, Airport.MagVar))
            ' Pos is before Pt1 when the course from Pos to Pt1 is within 90° of the path course.
            ' It is past Pt2 when the course to Pt2 is within 90° of the reverse course. For
            ' example, with the path heading 090 and Pos midway on it, Pos→Pt1 is 270 and Pos→Pt2
            ' is 090, both 180° off, so the result is True. A missing MagVar becomes 0, and since
            ' all three courses share it, only the relative angles matter.
            If Math.Abs(Geo.TurnToBearingDegrees(Pt1Brng, Brng)) < 90 OrElse Math.Abs(Geo.TurnToBearingDegrees(Pt2Brng, (Brng + 180) Mod 360)) < 90 Then Return False

            Return True
        End Get

    End Property

    Private MyMidPoint As GeoPoint
    ReadOnly Property MidPoint As GeoPoint
        Get
            If MyMidPoint Is Nothing Then
                ' Plain average of latitudes and longitudes. It is cached, so points added after
                ' the first read are not reflected.
                Dim MyLat As Single = TaxiPoints.Sum(Function(x) x.Position_Latitude) / TaxiPoints.Count
                Dim MyLon As Single = TaxiPoints.Sum(Function(x) x.Position_Longitude) / TaxiPoints.Count
                MyMidPoint = New GeoPoint(MyLat, MyLon)
            End If
            Return MyMidPoint
        End Get
    End Property

    ReadOnly Property MinDistanceFromEnd(pos As GeoPoint) As Single
        Get
            Dim ThisPt As TaxiPoint = TaxiPoints.OrderBy(Function(x) x.Position(pos)).FirstOrDefault
            ' An empty path gives Single.MaxValue rather than an exception.
            If ThisPt Is Nothing Then Return Single.MaxValue
            Return ThisPt.Position(pos)

        End Get
    End Property

    ReadOnly Property DistanceFromEdge(Pos As GeoPoint) As Single
        Get
            If TaxiPoints.Count < 2 Then Return Single.MaxValue
            ' Outside the segment's ends, the nearest point is the closest part of the path.
            ' Between them, the perpendicular offset is used, with Abs dropping its side sign.
            If Not PositionAbeamPath(TaxiPoints(0), TaxiPoints(1), Pos) Then
                Return TaxiPoints.ToList.Select(Function(x) x.Position(Pos)).Min
            Else
                Return Math.Abs(DistanceOffCenterlineNM(TaxiPoints(0), TaxiPoints(1), Pos))
            End If
        End Get
    End Property

    ReadOnly Property DistanceOffCenterlineNM(Pt1 As TaxiPoint, Pt2 As TaxiPoint, Pos As GeoPoint) As Single
        Get
            ' A Pt1 or Pt2 of Nothing is not checked here.
            If Pos Is Nothing OrElse Pos.IsEmpty Then Return Single.MaxValue
            Return Geo.GetDistanceOffCourseNM(Pt1.Position, Pt2.Position, Pos)

        End Get
    End Property

    ReadOnly Property MagHeading As Single
        Get
            If TaxiPoints.Count > 1 Then
                ' Airport.MagVar is passed as is, without the zero default used in
                ' PositionAbeamPath.
                Return Geo.GetMagneticCourseDegrees(TaxiPoints(0).Position, TaxiPoints(1).Position, Airport.MagVar)
            End If
            ' A path with fewer than two points reports 0.
            Return 0
        End Get
    End Property

    ReadOnly Property MagHeadingReverse As Single
        Get
            If TaxiPoints.Count > 1 Then
                Return Geo.GetMagneticCourseDegrees(TaxiPoints(1).Position, TaxiPoints(0).Position, Airport.MagVar)
            End If
            Return 0
        End Get
    End Property

    ReadOnly Property LengthNM As Single
        Get
            ' Only a two-point path has a length; any other count reports positive infinity.
            If TaxiPoints.Count = 2 Then Return TaxiPoints(0).Position(TaxiPoints(1).Position)
            Return Single.PositiveInfinity
        End Get
    End Property

    Public Property Id As Integer
    Public Property Type As Nullable(Of TaxiPathType)
    Public Property SurfaceType As Nullable(Of SurfaceType)
    Public Property Width As Nullable(Of Single)
    Public Property WeightLimit As Nullable(Of Single)
    Public Property Name As String
    Public Property NameIndex As Byte?
    Public Property UserModified As Boolean?
    Public Property Airport_Id As Integer
    Overridable Property TaxiPoints As ICollection(Of TaxiPoint)
    Overridable Property Airport As Airport
    <Xml.Serialization.XmlIgnore>
    Property Score As Double

    Private MyRwyName As String
    <Xml.Serialization.XmlIgnore>
    Property RwyName As String
        Get
            ' An empty cached value counts as not yet worked out, so an empty result is rebuilt on
            ' every read, and setting "" forces a rebuild.
            If String.IsNullOrEmpty(MyRwyName) Then
                MyRwyName = ""
                If String.IsNullOrEmpty(Name) Then Return String.Empty
                If Name.Contains("-") OrElse Name.Contains("/") Then
                    'The name could be two runways - like s-7/25
                    Dim RwyNames As String() = Name.Split(New String() {"-", "/"}, StringSplitOptions.RemoveEmptyEntries)
                    ' For "7/25" this gives "7". Only the first piece is kept before the runway
                    ' lookup below.
                    MyRwyName = RwyNames.First.ToUpper.Replace("SOUTH", "").Replace("NORTH", "").Trim
                Else
                    MyRwyName = Name.ToUpper.Replace("SOUTH", "").Replace("NORTH", "").Trim
                End If
                Dim MyRwy = Airport.GetRunway(MyRwyName)
                If Not MyRwy Is Nothing Then
                    Dim OppRwy = MyRwy.OppositeRunway
                    If Not OppRwy Is Nothing AndAlso Not MidPoint Is Nothing Then
                        ' If the midpoint is nearer the opposite runway's position, that end is
                        ' named instead, so a "7/25" path near runway 25's position reads "25".
                        ' This name is not trimmed.
                        If MidPoint(MyRwy.Position) > MidPoint(OppRwy.Position) Then
                            MyRwyName = OppRwy.Name.ToUpper.Replace("SOUTH", "").Replace("NORTH", "")
                        End If
                    End If
                End If
            End If
            Return MyRwyName
        End Get
        Set(value As String)
            MyRwyName = value
        End Set
    End Property

End Class


''' <summary>
''' Flat XML-friendly copy of a TaxiPath that carries the airport as an ICAO code, and does not
''' carry NameIndex or Score.
''' </summary>
Public Class SerializablePath

    Sub New()
        TaxiPts = New List(Of SerializableTaxiPt)
    End Sub

    Sub New(Pth As TaxiPath)
        TaxiPts = New List(Of SerializableTaxiPt)
        Init(Pth)
    End Sub

    ''' <summary>
    ''' Appends to TaxiPts without clearing it, so calling Init again on the same object adds the
    ''' points a second time.
    ''' </summary>
    Public Sub Init(Pth As TaxiPath)
        ' A missing Airport leaves Airport_ICAO empty. Any other exception is passed on to the
        ' caller.
        Try
            Me.Id = Pth.Id
            Me.Airport_Id = Pth.Airport_Id
            If Pth.Airport IsNot Nothing Then Me.Airport_ICAO = Pth.Airport.ICAO_Code
            Me.Type = Pth.Type
            Me.SurfaceType = Pth.SurfaceType
            Me.Width = Pth.Width
            Me.WeightLimit = Pth.WeightLimit
            Me.Name = Pth.Name
            Me.UserModified = Pth.UserModified
            For Each Tp In Pth.TaxiPoints
                Dim NewTp As New SerializableTaxiPt
                ' Each point is converted by SerializableTaxiPt.Init, mirroring the
                ' TaxiPoint(SerializableTaxiPt) constructor used when rebuilding a TaxiPath.
                NewTp.Init(Tp)
                TaxiPts.Add(NewTp)
            Next

        Catch ex As Exception
            Throw
        End Try

    End Sub

    Public Property TaxiPts As List(Of SerializableTaxiPt)
    Public Property Id As Integer
    Public Property Type As Nullable(Of TaxiPathType)

    Public Property SurfaceType As Nullable(Of SurfaceType)
    Public Property Width As Nullable(Of Single)
    Public Property WeightLimit As Nullable(Of Single)
    Public Property Name As String
    Public Property UserModified As Boolean?
    Public Property Airport_Id As Integer
    Public Property Airport_ICAO As String

End Class
