' Builds flight-plan waypoint lists that follow circular arcs, and holds a few string, network and
' process helpers. Each arc builder asks Geo for a list of points spaced a set number of degrees
' apart. It wraps each point in an FPWpt, sets the track and distance of the segment arriving at
' it, and then turns the last waypoint into a summary of the whole arc. GetTurnArc finds a turn
' centre from the ground speed and the two courses, then hands it to the centre-based
' CreateProcedureTurnArc. FixName normalises place names through a fixed chain of whole-word
' substitutions that upper-case the text.
Imports System.Data.Entity

Imports System.Linq
Imports System.Net
Imports System.Net.Sockets

Imports System.Management
Imports System.Diagnostics
Imports System.Text.RegularExpressions


Partial Public Module modP2ADataGlobal

    ''' <summary>
    ''' Builds a DME arc from a start radial and a sweep angle. The last waypoint is relabelled as
    ''' the arc leg and carries the whole arc's length and its chord course.
    ''' </summary>
    Public Function CreateDMEArcRoute(ByVal Leg As TERP_Leg, ByVal CtrPos As GeoPoint, StartRadial As Integer, TurnDir As TurnDirection, SweepAngle As Double,
                                      ByVal radiusNM As Single, ByVal DegreesOfArcBetweenPts As Integer, MagVar As Integer) As List(Of FPWpt)

        Dim ArcRoute As New List(Of FPWpt)
        Dim sLegDist As Single = 0
        ' Returns an empty list when Geo gives no points.
        Dim LatLonPts As List(Of GeoPoint) = Geo.GetDMEArcRoute(CtrPos, StartRadial, TurnDir, SweepAngle, radiusNM, DegreesOfArcBetweenPts)

        If LatLonPts Is Nothing Then Return ArcRoute

        Dim Cnt As Integer = 0

        For Each LatLonPt In LatLonPts
            Cnt += 1
            Dim wpt As New FPWpt(Leg) With {.MagVar = MagVar}

            ' Appends the 1-based position to whatever identifier the leg-based constructor gave,
            ' so points read as ...1, ...2, and so on.
            wpt.Identifier &= Cnt.ToString
            wpt.Via = "Dir"
            wpt.Name = wpt.Name & ""
            wpt.Position = LatLonPt
            ' Every point but the last adds the distance to the next point, so sLegDist ends as
            ' the total arc length. With three points it is p0-p1 plus p1-p2.
            If Cnt < LatLonPts.Count Then
                wpt.Type = FPWaypointType.ArcSegment
                sLegDist += Geo.GetDistanceNM(LatLonPts.Item(Cnt - 1), LatLonPts.Item(Cnt))
            End If
            ' From the second point on, Track and TrackDistance describe the segment arriving from
            ' the previous point. The first point keeps the constructor's values.
            If Cnt > 1 Then
                If LatLonPts.Count > (Cnt - 2) Then
                    wpt.Track = Geo.GetMagneticCourseDegrees(LatLonPts.Item(Cnt - 2), LatLonPts.Item(Cnt - 1), MagVar)
                    wpt.TrackDistance = Geo.GetDistanceNM(LatLonPts.Item(Cnt - 2), LatLonPts.Item(Cnt - 1))
                End If
            End If

            ArcRoute.Add(wpt)

        Next

        ' The last point's per-segment values are replaced: TrackDistance becomes the summed arc
        ' length and Track becomes the course from the first point to the last.
        If ArcRoute.Count > 0 Then


            ArcRoute.Last().Name = "ARC " & Leg.Identifier
            ArcRoute.Last().Identifier = "ARC>" & Leg.Identifier

            If Not String.IsNullOrEmpty(ArcRoute.Last().Tag) Then
                ArcRoute.Last().Identifier &= "    " & ArcRoute.Last().Tag
            End If

            ArcRoute.Last.Via = "Dir"
            ArcRoute.Last.TrackDistance = sLegDist
            ArcRoute.Last.Track = Geo.GetMagneticCourseDegrees(ArcRoute.First.Position, ArcRoute.Last.Position, MagVar)
            ArcRoute.Last.Type = FPWaypointType.TERP_Leg
        End If
        Return ArcRoute
    End Function

    ''' <summary>
    ''' Same sampling as the radial-based overload, but the arc runs from FmPt to toPt. The last
    ''' point always gets the total length, and is renamed only when NameLastWpt is True.
    ''' </summary>
    Public Function CreateDMEArcRoute(ByVal Leg As TERP_Leg, ByVal CtrPos As GeoPoint, ByVal FmPt As GeoPoint, ByVal toPt As GeoPoint,
                                      ByVal radiusNM As Single, TurnDir As TurnDirection, ByVal DegreesOfArcBetweenPts As Integer, MagVar As Single,
                                      NameLastWpt As Boolean) As List(Of FPWpt)

        Dim ArcRoute As New List(Of FPWpt)
        ' The radius given to Geo is computed from the centre and FmPt through GeoPoint's default
        ' member, the same form used below for segment lengths.
        Dim rad As Single = CtrPos(FmPt)
        Dim sLegDist As Single = 0
        Dim LatLonPts As List(Of GeoPoint) = Geo.GetDMEArcRoute(CtrPos, FmPt, toPt, rad, TurnDir, DegreesOfArcBetweenPts)

        If LatLonPts Is Nothing Then Return ArcRoute

        Dim Cnt As Integer = 0

        For Each LatLonPt In LatLonPts
            Cnt += 1
            Dim wpt As New FPWpt(Leg) With {.MagVar = MagVar}

            wpt.Identifier = wpt.Identifier & Cnt.ToString
            wpt.Name = wpt.Name & ""
            wpt.Via = "Dir"
            wpt.Position = LatLonPt
            If Cnt < LatLonPts.Count Then
                wpt.Type = FPWaypointType.ArcSegment
                sLegDist += Geo.GetDistanceNM(LatLonPts.Item(Cnt - 1), LatLonPts.Item(Cnt))
            End If
            If Cnt > 1 Then
                If LatLonPts.Count > (Cnt - 2) Then
                    wpt.Track = Geo.GetMagneticCourseDegrees(LatLonPts.Item(Cnt - 2), LatLonPts.Item(Cnt - 1), MagVar)
                    wpt.TrackDistance = Geo.GetDistanceNM(LatLonPts.Item(Cnt - 2), LatLonPts.Item(Cnt - 1))
                End If
            End If

            ArcRoute.Add(wpt)

        Next

        If ArcRoute.Count > 0 Then
            ArcRoute.Last.TrackDistance = sLegDist
            ' When relabelled, the tag goes on Name rather than Identifier, and Via is cleared.
            ' When not relabelled, the last point keeps its last-segment Track and its constructor
            ' Type.
            If NameLastWpt = True Then
                ArcRoute.Last().Name = Leg.Identifier
                ArcRoute.Last().Identifier = Leg.Identifier
                If Not String.IsNullOrEmpty(ArcRoute.Last().Tag) Then
                    ArcRoute.Last().Name &= "    " & ArcRoute.Last().Tag
                End If
                ArcRoute.Last.Via = ""
                ArcRoute.Last.Track = Geo.GetMagneticCourseDegrees(ArcRoute.First.Position, ArcRoute.Last.Position, MagVar)
                ArcRoute.Last.Type = FPWaypointType.TERP_Leg
            End If
        End If
        Return ArcRoute
    End Function

    ''' <summary>
    ''' Builds the arc flown while turning from OBCourse to IBCourse, starting at OBStartPos. The
    ''' radius comes from ground speed and turn rate, which defaults to 3 degrees per second.
    ''' </summary>
    Public Function GetTurnArc(ByVal Leg As TERP_Leg, ByVal OBCourse As Integer, ByVal OBStartPos As GeoPoint, ByVal IBCourse As Integer,
                               ByVal TurnDir As TurnDirection, ByVal gndSpeed As Integer, ByVal MagVar As Single,
                               Optional ByVal TurnDegreesPerSec As Integer = 3) As List(Of FPWpt)

        Dim ListWaypoints As New List(Of FPWpt)

        Dim radiusNM = Geo.GetTurnRadius(gndSpeed, TurnDegreesPerSec)

        ' With no direction given, a negative result from GetTurnToCourseDegrees means turning
        ' left is the shorter way.
        If TurnDir = TurnDirection.TurnNone Then
            If Geo.GetTurnToCourseDegrees(OBCourse, IBCourse) < 0 Then
                TurnDir = TurnDirection.TurnLeft
            Else
                TurnDir = TurnDirection.TurnRight
            End If
        End If

        Dim TurnDeg = Math.Abs(Geo.TurnToBearingDegrees(OBCourse, IBCourse, TurnDir))

        Dim startPT As GeoPoint
        Dim endPT As GeoPoint

        ' The courses are true, as the radials below; MagVar only gives the arc points' magnetic
        ' tracks.
        Select Case TurnDir
            Case TurnDirection.TurnLeft
                ' startPT is the turn centre, one radius off the course on the turning side. For a
                ' right turn from 090 to 180, the centre lies at 180 from OBStartPos, and the end
                ' radial is (90-90+360+90) Mod 360 = 090. The arc therefore runs clockwise from
                ' the centre's north radial to its east radial.
                startPT = Geo.GetLatLonOfRadialDistanceNM(OBStartPos, (OBCourse + 270) Mod 360, radiusNM)
                endPT = Geo.GetLatLonOfRadialDistanceNM(startPT, (OBCourse + 450 - TurnDeg) Mod 360, radiusNM)

            Case TurnDirection.TurnRight
                startPT = Geo.GetLatLonOfRadialDistanceNM(OBStartPos, (OBCourse + 90 + 360) Mod 360, radiusNM)

                endPT = Geo.GetLatLonOfRadialDistanceNM(startPT, (OBCourse - 90 + 360 + TurnDeg) Mod 360, radiusNM)
        End Select

        ' Passes startPT as the centre and OBStartPos as the first arc point, with points every 9
        ' degrees.
        ListWaypoints.AddRange(CreateProcedureTurnArc(Leg, startPT, OBStartPos, endPT, radiusNM, TurnDir, 9, MagVar))

        Return ListWaypoints

    End Function

    ''' <summary>
    ''' Arcs from startPos to endPos around their midpoint, so the radius is half their separation.
    ''' Every point is an unnamed ArcSegment, and the first has a TrackDistance of 0.
    ''' </summary>
    Public Function CreateProcedureTurnArc(Leg As TERP_Leg, ByVal startPos As GeoPoint, ByVal startMagCourse As Double, ByVal endPos As GeoPoint, ByVal endMagCourse As Double,
                                           ByVal TurnDir As TurnDirection, ByVal DegreesOfArcBetweenPts As Integer, MagVar As Single) As List(Of FPWpt)

        Dim ArcRoute As New List(Of FPWpt)
        Dim CtrPos = Geo.GetMidPoint(startPos, endPos)
        Dim rad As Single = CtrPos(startPos)
        Dim sLegDist As Single = 0
        Dim LatLonPts As List(Of GeoPoint) = Geo.GetDMEArcRoute(CtrPos, startPos, endPos, rad, TurnDir, DegreesOfArcBetweenPts)
        If LatLonPts Is Nothing Then Return ArcRoute
        Dim wpt As FPWpt
        For Each LatLonPt In LatLonPts
            wpt = New FPWpt(Leg)
            wpt.Name = ""
            wpt.Identifier = ""
            wpt.Position = LatLonPt
            wpt.Type = FPWaypointType.ArcSegment
            wpt.Via = "Dir"
            If ArcRoute.Count > 0 Then
                ' sLegDist holds the length of the segment arriving here from the previous point.
                sLegDist = ArcRoute.Last().Position(LatLonPt)
            End If
            wpt.TrackDistance = sLegDist
            ArcRoute.Add(wpt)
        Next

        Return ArcRoute
    End Function

    ''' <summary>
    ''' Centre-based arc between FmPt and toPt; Leg may be Nothing. The last point is marked
    ''' "ArcTo", keeps the Type the constructor gave it, and carries the total length and the
    ''' FmPt-to-toPt course.
    ''' </summary>
    Public Function CreateProcedureTurnArc(Leg As TERP_Leg, ByVal CtrPos As GeoPoint, ByVal FmPt As GeoPoint, ByVal toPt As GeoPoint,
                                           ByVal radiusNM As Single, ByVal TurnDir As TurnDirection, ByVal DegreesOfArcBetweenPts As Integer, MagVar As Single) As List(Of FPWpt)

        Dim ArcRoute As New List(Of FPWpt)

        Dim sLegDist As Single = 0
        Dim LatLonPts As List(Of GeoPoint) = Geo.GetDMEArcRoute(CtrPos, FmPt, toPt, radiusNM, TurnDir, DegreesOfArcBetweenPts)

        If LatLonPts Is Nothing Then Return ArcRoute

        Dim Cnt As Integer = 0

        For Each LatLonPt In LatLonPts
            Cnt += 1
            Dim wpt As FPWpt
            ' Without a leg, the parameterless constructor is used, so names and identifiers start
            ' from its defaults.
            If Not Leg Is Nothing Then
                wpt = New FPWpt(Leg) With {.MagVar = MagVar}
            Else
                wpt = New FPWpt() With {.MagVar = MagVar}
            End If

            wpt.Name = wpt.Name & ""
            wpt.Identifier = wpt.Identifier & ""
            wpt.Via = "Dir"
            wpt.Position = LatLonPt
            If Cnt < LatLonPts.Count Then
                wpt.Type = FPWaypointType.ArcSegment
                sLegDist += Geo.GetDistanceNM(LatLonPts.Item(Cnt - 1), LatLonPts.Item(Cnt))
            End If
            If Cnt > 1 Then
                If LatLonPts.Count > (Cnt - 2) Then
                    wpt.Track = Geo.GetMagneticCourseDegrees(LatLonPts.Item(Cnt - 2), LatLonPts.Item(Cnt - 1), MagVar)
                    wpt.TrackDistance = Geo.GetDistanceNM(LatLonPts.Item(Cnt - 2), LatLonPts.Item(Cnt - 1))
                End If
            End If

            ArcRoute.Add(wpt)
        Next

        If ArcRoute.Count > 0 Then
            ArcRoute.Last.Name = ""
            ArcRoute.Last.Identifier = "ArcTo"
            ArcRoute.Last.Via = "Dir"
            ArcRoute.Last.TrackDistance = sLegDist
            ArcRoute.Last.Track = Geo.GetMagneticCourseDegrees(FmPt, toPt, MagVar)
        End If
        Return ArcRoute
    End Function

    ''' <summary>
    ''' Expands common abbreviations in a place name into whole words. For example, "ST LOUIS LK"
    ''' becomes "SAINT LOUIS LAKE". Any name that gets a match comes back in upper case.
    ''' </summary>
    Public Function FixName(tName As String) As String

        ' Order matters: each call works on the previous result, and calls that map a word to
        ' itself only upper-case the name.
        tName = FixName(tName, "ST", "SAINT")
        tName = FixName(tName, "SAINT", "SAINT")
        tName = FixName(tName, "STE", "SAINTE")
        tName = FixName(tName, "SAINTE", "SAINTE")
        tName = FixName(tName, "FT", "FORT")
        tName = FixName(tName, "FORT", "FORT")
        tName = FixName(tName, "MT", "MOUNT")
        tName = FixName(tName, "LK", "LAKE")
        tName = FixName(tName, "PT", "POINT")
        tName = FixName(tName, "CTR", "CENTER")
        tName = FixName(tName, "FLD", "FIELD")
        tName = FixName(tName, "SPTC", "AIRPORT")
        tName = FixName(tName, "AIRPORT", "AIRPORT")
        tName = FixName(tName, "ARPT", "AIRPORT")
        tName = FixName(tName, "APT", "AIRPORT")
        tName = FixName(tName, "DIST", "DISTRICT")
        tName = FixName(tName, "VLY", "VALLEY")
        tName = FixName(tName, "VALLEY", "VALLEY")
        tName = FixName(tName, "VLLEY", "VALLEY")
        tName = FixName(tName, "INTL", "INTERNATIONAL")
        tName = FixName(tName, "BCH", "BEACH")

        ' From here on, periods count as word breaks, so only the later calls see a word such as
        ' "BCH." as BCH.
        tName = tName.Replace(".", " ")
        tName = FixName(tName, "AFB", "AIRFORCE BASE")
        tName = FixName(tName, "AIRFORCE BASE", "AIRFORCE BASE")
        tName = FixName(tName, "USAF", "AIRFORCE BASE")
        ' Without this guard, a name already holding "AIRFORCE BASE" would match AIRFORCE and
        ' become "AIRFORCE BASE BASE".
        If Not tName.ToUpper.Contains("AIRFORCE BASE") Then tName = FixName(tName, "AIRFORCE", "AIRFORCE BASE")
        tName = FixName(tName, "NAS", "NAVY AIR STATION")
        ' Repeats the BCH expansion for names where the word only became whole once periods were
        ' replaced.
        tName = FixName(tName, "BCH", "BEACH")
        tName = FixName(tName, "BRG", "BRIDGE")
        tName = FixName(tName, "CG", "COAST GUARD")
        tName = FixName(tName, "USAF RANGE", "AIR FORCE TEST RANGE")
        ' Works the other way: the long form is shortened to MCAS.
        tName = FixName(tName, "MARINE CORPS AIR STATION", "MCAS")
        tName = FixName(tName, "MCAS", "MCAS")

        Return tName
    End Function

    ''' <summary>
    ''' Replaces whole-word occurrences of oldStr with newStr, matching without regard to case. When
    ''' anything is replaced, the whole result is upper-cased; otherwise nm is returned unchanged.
    ''' </summary>
    Private Function FixName(nm$, oldStr$, newStr$) As String

        ' A name that is exactly oldStr with no spaces fails all three checks, so it is left
        ' unchanged and not upper-cased.
        If nm.ToUpper.StartsWith(oldStr.ToUpper & " ") OrElse
            nm.ToUpper.Contains(" " & oldStr.ToUpper & " ") OrElse
            nm.ToUpper.EndsWith(" " & oldStr.ToUpper) Then
            ' Only whole-word occurrences, bounded by spaces or the ends of the name, are replaced.
            Return Regex.Replace(nm.ToUpper, "(?<![^ ])" & Regex.Escape(oldStr.ToUpper) & "(?![^ ])", newStr)
        End If
        Return nm
    End Function

    Public Function GetLocalIPAddress() As String
        Try
            ' Takes the host's first IPv4 address. If there is none, FirstOrDefault gives Nothing
            ' and ToString throws, so the error is logged and "" is returned.
            Return Dns.GetHostEntry(Dns.GetHostName).AddressList.Where(Function(iPad) iPad.AddressFamily = AddressFamily.InterNetwork).Select(Function(iPad) iPad).FirstOrDefault.ToString()
        Catch ex As Exception
            Trace.WriteLine("Error getting local IP address: " & ex.ToString)
        End Try
        Return ""
    End Function

    Public Function IsProcessOpen(name As String) As Boolean
        For Each clsProcess As Process In Process.GetProcesses()

            ' Only the process name is lower-cased, so name must be given in lower case to match.
            ' Substrings also match, so "note" finds "notepad".
            If clsProcess.ProcessName.ToLower().Contains(name) Then

                'If Process is running it returns true.
                Return True
            End If

        Next
        Return False
    End Function

    ''' <summary>
    ''' Removes Nothing and "" entries from the list in place and returns the same list. Entries
    ''' holding only whitespace stay.
    ''' </summary>
    Public Function StripEmptyItems(ByRef TheList As List(Of String)) As Object
        ' Walking from the end keeps RemoveAt from shifting items that have not been checked yet.
        For i = TheList.Count - 1 To 0 Step -1
            If String.IsNullOrEmpty(TheList.Item(i)) Then
                TheList.RemoveAt(i)
            End If
        Next

        Return TheList
    End Function

End Module
