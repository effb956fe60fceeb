' Finds the ARTCC controllers near a position, draws airspace boundaries as closed routes on a
' GMap overlay, picks numbered or recycled file names in a folder, and computes polygon centroids
' and areas, plus two case-insensitive string matchers. GetARTCCControllersInRange reads the
' shared FlightData.ARTCCControllerAirspaces list and only reads it. GetBoundaryCenterPoint feeds
' latitude/longitude pairs into GetCentroid. FindCentroid relies on PolygonArea and
' SignedPolygonArea for its scaling and sign.
Imports System.ServiceModel
Imports System.Windows.Forms
Imports System.Math
Imports System.IO
Imports System.Text.RegularExpressions
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports System.Speech
Imports System.Speech.Synthesis
Imports System.Windows.Forms.ToolStripItem
Imports Microsoft.Win32
Imports GMap.NET.WindowsForms.Markers
Imports System.Web.Script.Serialization
Imports System.Drawing.Drawing2D
Imports System.Net.Http
Imports System.Data.Entity
Imports SharpDX
Imports NAudio.Wave
Imports Equin.ApplicationFramework
Imports GMap.NET.WindowsForms.ToolTips

Partial Public Module modP2ADataGlobal

    ''' <summary>
    ''' Determines which ARTCC controllers control the airspace that a position is in 
    ''' </summary>
    ''' <param name="Pos">Point to check ARTCC controllers</param>
    ''' <param name="RangeNM">Range in NM to search ARTCC airspace boundaries (radius). This is used because often, a user wants a controller from an ARTCC they aren't in.</param>
    ''' <param name="Freq">Frequency to match in Controller or Sector (digits should be after decimal such as 1.234). Not Required.</param>
    ''' <returns></returns>
    Public Function GetARTCCControllersInRange(ByVal Pos As GeoPoint, ByVal RangeNM As Integer, Optional ByVal Freq As Decimal = 0) As List(Of ATCController)

        ' Latitude goes in X and longitude in Y, the same layout GetBoundaryCenterPoint and
        ' GetCentroid use.
        Dim PosPointF As New PointF(Pos.Latitude.Value, Pos.Longitude.Value)
        ' The distance test is strict and runs against each airspace's Position, not its boundary,
        ' so an airspace whose reference point is RangeNM or more away is dropped even if its edge
        ' is close.
        Dim ARTCCs As List(Of Airspace) = (From ArtccAirspace In FlightData.ARTCCControllerAirspaces Where ArtccAirspace.Position.DistanceBetweenNM(Pos) < RangeNM Select ArtccAirspace).ToList
        If ARTCCs.Count > 0 Then
            ' Takes the first airspace in FlightData order whose boundary contains the point; if
            ' that airspace has no controller, BestMatch is Nothing and pure distance order is
            ' kept.
            Dim BestMatch = (From Boundary In ARTCCs Where Boundary.IsPointInAirspaceBoundary(PosPointF) Select Boundary.ATCController).FirstOrDefault
            ' Airspaces without a controller are excluded, so the result never contains Nothing
            ' entries.
            Dim MatchControllers As List(Of ATCController) = (From Boundary In ARTCCs Where Boundary.ATCController IsNot Nothing Order By Boundary.Position.DistanceBetweenNM(Pos) Select Boundary.ATCController).ToList
            ' Example: airspaces at 50, 120 and 180 NM, with the point inside the 120 NM one, end
            ' up ordered 120, 50, 180.
            If BestMatch IsNot Nothing Then
                'If we have a best match, move that controller to the top of our list.
                If Not ReferenceEquals(BestMatch, MatchControllers.FirstOrDefault) Then
                    'best match is in the list, if it isn't in 1st place, make it so.
                    Dim removed = MatchControllers.Remove(BestMatch)
                    MatchControllers.Insert(0, BestMatch)
                End If
            End If
            ' The frequency filter runs after the reorder, so a containing airspace on the right
            ' frequency still comes first; zero or a negative Freq means no filter and the match
            ' must be exact.
            If Freq > 0 Then
                'Grab 3 closest with matching frequency. Need to first filter controllers.
                Return (From Ctrl In MatchControllers Where Ctrl.SectorFrequency = Freq Select Ctrl).Take(3).ToList
            Else
                'Just grab first 3
                Return MatchControllers.Take(3).ToList
            End If
        Else
            ' Callers always get a list, empty rather than Nothing, when no airspace is in range.
            Return New List(Of ATCController)
        End If

    End Function

    ''' <summary>
    ''' Walks the boundary points in order, turns each one into map vertices according to its
    ''' BoundaryVia code, then draws one closed blue polyline on the given overlay.
    ''' </summary>
    Public Sub DisplayAirspaceBoundary(ByVal AirSpc As Airspace, ByVal Map As GMapControl, ByVal Overlay As GMapOverlay)

        Dim ptl As List(Of BoundaryPoint) = AirSpc.BoundaryPoints.ToList
        If ptl IsNot Nothing Then
            Dim mapPtList As New List(Of GMap.NET.PointLatLng)
            Dim Zm As Integer = modGMapGlobal.GMapGetZoom(Map)

            For Each ap As BoundaryPoint In ptl
                ' A point with no BoundaryVia is treated as a plain vertex.
                If ap.BoundaryVia Is Nothing AndAlso ap.Position IsNot Nothing AndAlso Not ap.Position.IsEmpty Then
                    mapPtList.Add(ap.Position.GMapPoint)
                End If
                Select Case ap.BoundaryVia
                    Case 1 'line
                        mapPtList.Add(ap.Position.GMapPoint)
                    Case 2
                    Case 3 'counterclockwise arc
                        Dim apCenter As New GeoPoint(ap.CenterPosition_Latitude.Value, ap.CenterPosition_Longitude.Value)
                        ' An arc runs from this point to the next one, so an arc on the last point
                        ' has no end and adds nothing.
                        Dim apInd As Integer = ptl.IndexOf(ap) + 1
                        If apInd < ptl.Count Then
                            Dim nxtPt As GeoPoint = ptl(apInd).Position
                            ' Arc vertices come from Geo.GetDMEArcRoute around the stored centre
                            ' at ArcDistance, turning left here and right in the clockwise case.
                            Dim dmepts As List(Of GeoPoint) = Geo.GetDMEArcRoute(apCenter, ap.Position, nxtPt, ap.ArcDistance.Value, TurnDirection.TurnLeft, 5)
                            For Each pt As GeoPoint In dmepts
                                mapPtList.Add(pt.GMapPoint)
                            Next
                        End If
                    Case 4 'clockwise arc
                        Dim apCenter As New GeoPoint(ap.CenterPosition_Latitude.Value, ap.CenterPosition_Longitude.Value)
                        Dim apInd As Integer = ptl.IndexOf(ap) + 1
                        If apInd < ptl.Count Then
                            Dim nxtPt As GeoPoint = ptl(apInd).Position
                            Dim dmepts As List(Of GeoPoint) = Geo.GetDMEArcRoute(apCenter, ap.Position, nxtPt, ap.ArcDistance.Value, TurnDirection.TurnRight, 5)
                            For Each pt As GeoPoint In dmepts
                                mapPtList.Add(pt.GMapPoint)
                            Next
                        End If
                    Case 10 'full circle clockwise arc
                        'Need to come up with circle from current position!
                        Dim apCenter As New GeoPoint(ap.CenterPosition_Latitude.Value, ap.CenterPosition_Longitude.Value)
                        ' Starting at radial 360 and ending at 359 lets the right-turning arc
                        ' sweep nearly the whole circle, because start and end cannot be the same
                        ' point.
                        Dim RadPoint As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(apCenter, 360, ap.ArcDistance.Value)
                        Dim LastRadPoint As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(apCenter, 359, ap.ArcDistance.Value)
                        Dim dmepts As List(Of GeoPoint) = Geo.GetDMEArcRoute(apCenter, RadPoint, LastRadPoint, ap.ArcDistance.Value, TurnDirection.TurnRight, 5)
                        For Each pt As GeoPoint In dmepts
                            mapPtList.Add(pt.GMapPoint)
                        Next
                    Case 11 'full circle counterclockwise arc
                        mapPtList.Add(ap.Position.GMapPoint)
                    Case 13
                        Dim apCenter As New GeoPoint(ap.CenterPosition_Latitude.Value, ap.CenterPosition_Longitude.Value)
                        'Need to come up with circle from current position!
                        Dim dmepts As List(Of GeoPoint) = Geo.GetDMEArcRoute(apCenter, ap.Position, ptl(0).Position, ap.ArcDistance.Value, TurnDirection.TurnLeft, 5)
                        For Each pt As GeoPoint In dmepts
                            mapPtList.Add(pt.GMapPoint)
                        Next

                    Case 14
                        Dim apCenter As New GeoPoint(ap.CenterPosition_Latitude.Value, ap.CenterPosition_Longitude.Value)
                        'Need to come up with circle from current position!
                        Dim dmepts As List(Of GeoPoint) = Geo.GetDMEArcRoute(apCenter, ap.Position, ptl(0).Position, ap.ArcDistance.Value, TurnDirection.TurnRight, 5)
                        For Each pt As GeoPoint In dmepts
                            mapPtList.Add(pt.GMapPoint)
                        Next

                End Select
            Next
            Dim rt As GMapRoute = Nothing
            ' A single vertex cannot form a line, so nothing is drawn unless there are at least
            ' two; repeating the first vertex closes the ring.
            If mapPtList.Count > 1 Then
                'Need to connect end to first
                mapPtList.Add(mapPtList.First)

                Dim rpen As New Pen(System.Drawing.Color.Blue, 5)

                rt = New GMapRoute(mapPtList, "")
                rt.Stroke = rpen
                modGMapGlobal.GMapAddRouteToOverlay(Map, Overlay, rt)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns a path in FilePath for a file named from BaseName: the bare name when no "BaseName."
    ''' file exists, the first free numbered slot otherwise, or the oldest file's name once ten or
    ''' more files match.
    ''' </summary>
    Public Function GetNewFileName(ByVal FilePath As String, ByVal BaseName As String, ByVal Ext As String) As String

        Dim TmpFile As String
        Dim di As New DirectoryInfo(FilePath)
        di.Refresh()
        If String.IsNullOrEmpty(Ext) Then
            ' With no Ext, the extension is everything after the first dot of BaseName, and a
            ' BaseName without a dot yields "".
            If BaseName.IndexOf(".") > -1 Then
                Ext = BaseName.Substring(BaseName.IndexOf(".") + 1)
            Else
                Return ""
            End If
        End If

        Dim AircraftFiles As List(Of FileInfo) = di.GetFiles.ToList
        If BaseName.IndexOf(".") > -1 Then
            BaseName = BaseName.Substring(0, BaseName.IndexOf("."))
        End If
        Dim SpecialFile As FileInfo = (From AircraftFile In AircraftFiles
                                       Where (
                                           AircraftFile.Name.Contains(BaseName + ".")
                                           )
                                       Select AircraftFile).FirstOrDefault
        If SpecialFile Is Nothing Then
            ' In this branch the returned path carries no extension.
            TmpFile = FilePath + "\" + BaseName
        Else
            'This sorting appears to be problematic
            AircraftFiles = (From File1 In AircraftFiles
                             Where (
                                File1.Name.Contains(BaseName)
                                )
                             Select File1
                             Order By File1.Name).ToList


            If AircraftFiles.Count > 0 Then
                If AircraftFiles.Count < 10 Then
                    Dim StartName As String = BaseName
                    For i = 0 To AircraftFiles.Count - 1
                        Dim FileName As String = AircraftFiles(i).Name
                        Dim NameExtIndex As Integer = BaseName.LastIndexOf(".")
                        Dim FileExtIndex As Integer = -1
                        If NameExtIndex = -1 Then
                            FileExtIndex = FileName.LastIndexOf(".")
                        Else
                            FileExtIndex = FileName.LastIndexOf(".", NameExtIndex)
                        End If
                        ' The suffix is the text between BaseName and the first dot, for example
                        ' "03" for log03.txt, or "" for log.txt, which is not numeric.
                        Dim FileIndex As String = If(FileName.IndexOf(".") > -1, FileName.Substring(0, FileName.IndexOf(".")), FileName).Substring(BaseName.Length)
                        If IsNumeric(FileIndex) Then
                            ' A gap in the numbering is reused: with log.txt and log02.txt,
                            ' position 1 sees 2 and offers log01 if that file does not exist yet.
                            If Val(FileIndex) <> i Then
                                Dim NewFileName As String = BaseName & i.ToString.PadLeft(2, "0")
                                If Not File.Exists(FilePath + "\" + NewFileName + If(Ext = "" OrElse Ext.StartsWith("."), "", ".") + Ext) Then
                                    BaseName = NewFileName
                                    Exit For
                                Else
                                    Continue For
                                End If
                            End If
                        End If
                        ' When one file matches and no gap was taken, the name becomes BaseName.1,
                        ' for example log.1 plus the extension.
                        If AircraftFiles.Count = 1 Then
                            BaseName = BaseName & ".1"
                            Exit For
                        End If
                    Next
                    If BaseName = StartName Then
                        BaseName = BaseName & AircraftFiles.Count.ToString.PadLeft(2, "0")
                    End If
                Else
                    'Log History size needs to be cleaned up
                    AircraftFiles = (From AircraftFIle In AircraftFiles
                                     Order By AircraftFIle.LastWriteTime).ToList
                    ' With ten or more matches, the least recently written file's name (up to its
                    ' first dot) is returned, so that file gets overwritten.
                    BaseName = AircraftFiles.First.Name.Substring(0, AircraftFiles.First.Name.IndexOf("."))
                End If
            End If

            ' A dot is inserted only when Ext lacks one, and the extension is lower-cased only in
            ' the returned path.
            TmpFile = FilePath & "\" & BaseName & IIf(String.IsNullOrEmpty(Ext), "", IIf(CStr(Ext.First) = ".", "", ".")) & Ext.ToLower
        End If

        Return TmpFile

    End Function

    Public Function GetBoundaryCenterPoint(ByVal PtList As List(Of BoundaryPoint)) As GeoPoint

        Dim PtFList As New List(Of System.Drawing.PointF)
        For Each Pt As BoundaryPoint In PtList
            ' Every boundary point must have both latitude and longitude, because Value on an
            ' empty nullable throws.
            Dim PtF As New System.Drawing.PointF(Pt.Position_Latitude.Value, Pt.Position_Longitude.Value)
            PtFList.Add(PtF)
        Next
        Dim CntrPt As System.Drawing.PointF = GetCentroid(PtFList)
        Dim gp As New GeoPoint(CntrPt.X, CntrPt.Y)
        Return gp

    End Function

    ''' <summary>
    ''' Turns each lat/lon (degrees, X = latitude) into a unit vector, sums the vectors and converts
    ''' the sum back, so the result is the spherical mean of the vertices rather than an
    ''' area-weighted centroid.
    ''' </summary>
    Public Function GetCentroid(poly As List(Of System.Drawing.PointF)) As System.Drawing.PointF
        'https://stackoverflow.com/a/18315015 - I like this one as it calculates for a sphere as well.
        Dim avgX As Single = 0
        Dim avgY As Single = 0
        Dim avgZ As Single = 0

        For Each c As System.Drawing.PointF In poly
            Dim lat As Double = c.X * PI / 180
            Dim lon As Double = c.Y * PI / 180

            avgX += Cos(lat) * Cos(lon)
            avgY += Cos(lat) * Sin(lon)
            avgZ += Sin(lat)
        Next


        ' Only the direction of the summed vector matters, so the sums are never divided by the
        ' count. For example, (0,0) and (0,90) sum to (1,1,0), which gives latitude 0 and
        ' longitude 45. An empty list gives (0,0).
        Dim lon2 As Double = Atan2(avgY, avgX)
        Dim hyp As Double = Sqrt(avgX * avgX + avgY * avgY)
        Dim lat2 As Double = Atan2(avgZ, hyp)

        Return New System.Drawing.PointF(lat2 * 180 / PI, lon2 * 180 / PI)
    End Function
    ''' <summary>
    ''' This is the plain arithmetic mean of X and Y: (0,0) and (2,4) give (1,2), and an empty list
    ''' divides 0 by 0 and returns NaN.
    ''' </summary>
    Public Function GetCentroidEasy(poly As List(Of System.Drawing.PointF)) As System.Drawing.PointF
        Dim average_X As Single = 0
        Dim average_Y As Single = 0
        For i As Integer = 0 To poly.Count - 1
            average_X += poly(i).X
            average_Y += poly(i).Y
        Next
        average_X /= poly.Count
        average_Y /= poly.Count

        Return New System.Drawing.PointF(average_X, average_Y)
    End Function

    ''' <summary>
    ''' This is the area-weighted centroid from the shoelace formula; it appends a copy of the first
    ''' point to the caller's list.
    ''' </summary>
    Public Function FindCentroid(ByVal points As List(Of System.Drawing.PointF)) As System.Drawing.PointF

        ' Add the first point at the end of the array.
        points.Add(New System.Drawing.PointF(points(0).X, points(0).Y))

        ' Find the centroid.
        Dim X As Single = 0
        Dim Y As Single = 0
        Dim second_factor As Single
        For i As Integer = 0 To points.Count() - 2
            ' Example, unit square (0,0),(1,0),(1,1),(0,1): the cross terms are 0,1,1,0, so X and
            ' Y both sum to 3; area 1 gives 3/6 = 0.5, and the signed area of -1 leaves the signs
            ' alone.
            second_factor = points(i).X * points(i + 1).Y - points(i + 1).X * points(i).Y
            X += (points(i).X + points(i + 1).X) * second_factor
            Y += (points(i).Y + points(i + 1).Y) * second_factor
        Next i

        If X = 0 AndAlso Y = 0 Then
            Debugger.Break()
        End If

        ' Divide by 6 times the polygon's area.
        Dim polygon_area As Single = PolygonArea(points.ToArray())
        ' A zero-area (collinear) polygon divides by zero here and gives a non-finite result.
        X /= (6 * polygon_area)
        Y /= (6 * polygon_area)

        ' If the signed area is positive, the polygon is
        ' oriented clockwise so reverse the signs.
        If (SignedPolygonArea(points.ToArray()) > 0) Then
            X = -X
            Y = -Y
        End If

        Return New System.Drawing.PointF(X, Y)
    End Function

    Public Function PolygonArea(ByVal points() As System.Drawing.PointF) As Single

        Return Abs(SignedPolygonArea(points))
    End Function

    ''' <summary>
    ''' Uses the trapezoid sum, which for the counter-clockwise unit square is -1, the negative of
    ''' the shoelace value.
    ''' </summary>
    Public Function SignedPolygonArea(ByVal points() As System.Drawing.PointF) As Single
        ' Add the first point to the end.
        ReDim Preserve points(points.Length)
        points(points.Length - 1) = points(0)

        ' Get the areas.
        Dim area As Single = 0
        For i As Integer = 0 To points.Length - 2
            area += (points(i + 1).X - points(i).X) * (points(i + 1).Y + points(i).Y) / 2
        Next i

        ' Return the result.
        Return area
    End Function

    Public Function StringContainsOneOf(ByVal InputStr As String, ByVal SearchTerms As List(Of String)) As Boolean

        For Each S As String In SearchTerms
            ' The match ignores case through ToLower; an empty search term matches any input, and
            ' an empty list returns False.
            If InputStr.ToLower.Contains(S.ToLower) Then
                Return True
            End If
        Next
        Return False

    End Function
    Public Function StringStartsWithOneOf(ByVal InputStr As String, ByVal SearchTerms As List(Of String)) As Boolean

        For Each S As String In SearchTerms
            ' Same rules as StringContainsOneOf, but each term must match at the start of the
            ' input.
            If InputStr.ToLower.StartsWith(S.ToLower) Then
                Return True
            End If
        Next
        Return False

    End Function

End Module
