' Reads a space-delimited FMS text file into this flight plan and writes the plan out again as a
' TFDi text file. On import, the plan is cleared and each line is resolved through FlightData
' lookups into ActiveRouteWpts or Route. A final step then sets leg distances and cruise altitude
' and calls BuildFPRoute. The shared gFlightPlanLoading flag is True while lines are read and is
' reset at the end. Export builds the whole file in memory from Route, filtered by
' gExportSIDSTARWaypoints, writes it as ISO-8859-1 and announces it through PublishPhrase.
' GetAltitude formats a signed, zero-padded altitude string, and MinimumSafeAltitude reports the
' minimum safe altitude of the last plan waypoint.
Imports P2A2021.modP2ADataGlobal
Imports System.Xml.XPath
Imports System.IO
Imports System.Xml.Serialization
Imports P2A2021.modP2AGlobals
Imports System.Text

Partial Public Class FltPlan

    ' --------------------------------------------------------------
    ' Flightplan import functions
    ' --------------------------------------------------------------

    Public Sub ImportFromXPlane10FMSFile(ByVal filePath As String)
        ' These locals are shared by all line types; wptNew holds the waypoint created for the
        ' current line so its target altitude can be set after AddWaypoint or CreateUserAirportWpt
        ' returns it.
        Dim wptNew As FPWpt
        Dim strLastWaypointID As String
        Dim lasteWPt As FPWpt
        Dim dctNewNavFix As NavFix
        Dim geo_cur_point As GeoPoint

        ' A missing file does nothing: no exception is raised and the current plan is not cleared.
        If System.IO.File.Exists(filePath) Then

            ' Only the last three characters are compared, upper-cased, so both "route.fms" and
            ' "ROUTE.FMS" are accepted.
            If filePath.Substring(filePath.Length - 3).ToUpper = "FMS" Then


                ' Clearing happens only after both checks pass, so a rejected path leaves the
                ' existing plan untouched.
                Call ClearFlightPlan()
                Dim fi As System.IO.FileInfo = New System.IO.FileInfo(filePath)
                ' The plan name is the file name minus its last four characters, e.g.
                ' "KJFK-EGLL.fms" gives "KJFK-EGLL".
                Me.Name = fi.Name.Substring(0, fi.Name.Length - 4)
                Dim parser As Microsoft.VisualBasic.FileIO.TextFieldParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(filePath)
                parser.TextFieldType = FileIO.FieldType.Delimited
                ' With a single-space delimiter, runs of spaces produce empty fields; these are
                ' filtered out below.
                parser.Delimiters = New String() {" "}

                Dim arrFields As String()
                Dim arrLine As IEnumerable(Of String)
                Dim strLineType As String
                Dim strID As String
                Dim globalairport As Airport

                Try

                    ' The flag is set before any line is read and is cleared in the Finally block,
                    ' so it drops back even if a line throws.
                    gFlightPlanLoading = True

                    While Not parser.EndOfData

                        arrFields = parser.ReadFields
                        ' Dropping empty fields makes the indices count only real tokens, e.g. "3
                        ' ABC  5000 50.1 8.2" becomes 3, ABC, 5000, 50.1, 8.2.
                        arrLine = arrFields.Where(Function(x) x.Length > 0)

                        ' Lines with four or fewer tokens are skipped entirely, and this includes
                        ' ADEP and DEST lines.
                        If arrLine.Count > 4 Then
                            ' Token 0 selects the case and token 1 is the identifier; the numeric
                            ' cases read token 2 as altitude, token 3 as latitude and token 4 as
                            ' longitude.
                            strID = arrLine(1)
                            strLineType = arrLine(0)

                            Select Case strLineType

                                Case "ADEP"

                                    ' ADEP only acts once a departure is known. If the last active
                                    ' waypoint is an airport and no destination is set yet, that
                                    ' airport is promoted to destination and removed from the
                                    ' waypoint list.
                                    If String.IsNullOrEmpty(Me.DepartureAirportICAOCode) = False Then
                                        If Me.ActiveRouteWpts.Count > 0 Then
                                            lasteWPt = Me.ActiveRouteWpts(Me.ActiveRouteWpts.Count - 1)

                                            If lasteWPt.Type = FPWaypointType.Airport Then
                                                If Me.DestinationAirport Is Nothing Then
                                                    strLastWaypointID = lasteWPt.Identifier
                                                    Call Me.SetDestinationAirport(strLastWaypointID, False)
                                                    Call Me.ActiveRouteWpts.Remove(lasteWPt)
                                                End If
                                            End If
                                        End If
                                        ' Return ends the import here and leaves the remaining
                                        ' lines unread; the Finally block still runs, so
                                        ' distances, cruise altitude and BuildFPRoute are still
                                        ' applied.
                                        Return

                                    End If
                                Case "DEST"

                                    ' The first DEST seen with no departure set becomes the
                                    ' departure. Later ones become the destination only if this is
                                    ' the file's last line; otherwise they are added as
                                    ' intermediate airport waypoints.
                                    If Me.DepartureAirportICAOCode = "" Then
                                        Call Me.SetDepartureAirport(strID, False)
                                    Else

                                        globalairport = Nothing
                                        ' EndOfData is already True here when the current line was
                                        ' the last one in the file.
                                        If parser.EndOfData Then
                                            globalairport = FlightData.GetAirport(strID, True, True)
                                            If globalairport IsNot Nothing Then
                                                Me.SetDestinationAirport(globalairport.ICAO_Code, False)
                                            End If
                                        Else
                                            globalairport = FlightData.GetAirport(strID, True, True)
                                            If globalairport IsNot Nothing Then
                                                Me.ActiveRouteWpts.Add(New FPWpt(globalairport))
                                            End If

                                        End If

                                    End If

                                Case "11"
                                    ' Coordinates are parsed with the invariant culture, so "50.5"
                                    ' reads the same on systems that use a comma as decimal
                                    ' separator.
                                    geo_cur_point = New GeoPoint With {.Latitude = Single.Parse(arrLine(3), System.Globalization.CultureInfo.InvariantCulture), .Longitude = Single.Parse(arrLine(4), System.Globalization.CultureInfo.InvariantCulture)}

                                    ' Seven-character identifiers are handled as user airport
                                    ' waypoints; if CreateUserAirportWpt returns Nothing, the line
                                    ' adds nothing.
                                    If strID.Length = 7 Then
                                        wptNew = Me.CreateUserAirportWpt(strID)
                                        If wptNew IsNot Nothing Then
                                            wptNew.TargetAltitude = CInt(arrLine(2))
                                            Me.ActiveRouteWpts.Add(wptNew)
                                        End If
                                    Else
                                        ' The lookup picks the fix with this identifier nearest to
                                        ' the file's coordinates.
                                        dctNewNavFix = FlightData.GetNearestNavFix(strID, geo_cur_point)
                                        ' A fix whose position gives a value above 0.5 against the
                                        ' file's point is also replaced. The replacement keeps the
                                        ' file's identifier and coordinates with zero magnetic
                                        ' variation.
                                        If dctNewNavFix Is Nothing OrElse (dctNewNavFix IsNot Nothing AndAlso geo_cur_point(dctNewNavFix.Position) > 0.5) Then
                                            'if no fix found create a fake
                                            dctNewNavFix = New NavFix With {.Identifier = CStr(arrLine(1)), .Type = NavFixType.Named, .Position = geo_cur_point, .MagVar = 0}
                                        End If

                                        ' AddWaypoint may return Nothing, in which case the line's
                                        ' altitude is not recorded.
                                        wptNew = Me.AddWaypoint(dctNewNavFix)
                                        If wptNew IsNot Nothing Then
                                            wptNew.TargetAltitude = CInt(arrLine(2))
                                        End If
                                    End If
                                Case "28"
                                    geo_cur_point = New GeoPoint With {.Latitude = Single.Parse(arrLine(3), System.Globalization.CultureInfo.InvariantCulture), .Longitude = Single.Parse(arrLine(4), System.Globalization.CultureInfo.InvariantCulture)}
                                    ' Type 28 lines are taken as they stand, with no database
                                    ' lookup, and go straight into ActiveRouteWpts.
                                    wptNew = New FPWpt With {.Identifier = CStr(arrLine(1)), .TargetAltitude = CInt(arrLine(2)), .Position = geo_cur_point}
                                    Me.ActiveRouteWpts.Add(wptNew)

                                Case "3"

                                    geo_cur_point = New GeoPoint With {.Latitude = Single.Parse(arrLine(3), System.Globalization.CultureInfo.InvariantCulture), .Longitude = Single.Parse(arrLine(4), System.Globalization.CultureInfo.InvariantCulture)}
                                    Dim dctNewVOR As VOR
                                    ' A VOR that cannot be found skips the line through Continue
                                    ' While; NDB lines below are handled the same way.
                                    dctNewVOR = FlightData.GetNearestVOR(strID, geo_cur_point)

                                    If dctNewVOR Is Nothing Then
                                        Continue While

                                    Else
                                        wptNew = Me.AddWaypoint(dctNewVOR)
                                        If wptNew IsNot Nothing Then
                                            wptNew.TargetAltitude = CInt(arrLine(2))
                                        End If
                                    End If

                                Case "2"

                                    Dim dctNewNDB As NDB
                                    geo_cur_point = New GeoPoint With {.Latitude = Single.Parse(arrLine(3), System.Globalization.CultureInfo.InvariantCulture), .Longitude = Single.Parse(arrLine(4), System.Globalization.CultureInfo.InvariantCulture)}
                                    dctNewNDB = FlightData.GetNearestNDB(strID, geo_cur_point)

                                    If dctNewNDB Is Nothing Then
                                        Continue While
                                    Else
                                        wptNew = Me.AddWaypoint(dctNewNDB)
                                        If wptNew IsNot Nothing Then
                                            wptNew.TargetAltitude = CInt(arrLine(2))
                                        End If
                                    End If

                                Case "1"

                                    Dim sngLAT As Single
                                    Dim sngLON As Single
                                    Dim localeairport As Airport
                                    Dim localeobj As Object
                                    ' Unlike the other cases, the parsed point is built here but
                                    ' only the identifier is used for the airport lookup.
                                    sngLAT = Single.Parse(arrLine(3), System.Globalization.CultureInfo.InvariantCulture)
                                    sngLON = Single.Parse(arrLine(4), System.Globalization.CultureInfo.InvariantCulture)
                                    geo_cur_point = New GeoPoint
                                    geo_cur_point.Latitude = sngLAT
                                    geo_cur_point.Longitude = sngLON

                                    ' Only the first four characters of the identifier are looked
                                    ' up. A shorter identifier is looked up whole.
                                    localeairport = FlightData.GetAirport(If(strID.Length > 4, strID.Substring(0, 4), strID), True, True)
                                    ' An unknown airport ignores the line. The first airport found
                                    ' becomes the departure, and each later one is passed to
                                    ' SetDestinationAirport; both results are appended to Route
                                    ' rather than ActiveRouteWpts.
                                    If localeairport IsNot Nothing Then
                                        If Me.DepartureAirport Is Nothing Then
                                            ' localeobj is typed Object, so the TargetAltitude
                                            ' assignment below is late-bound, and the string token
                                            ' is converted at run time.
                                            localeobj = SetDepartureAirport(localeairport, False)
                                            If localeobj IsNot Nothing Then
                                                localeobj.TargetAltitude = arrLine(2)
                                                Me.Route.Add(localeobj)
                                            End If
                                        Else
                                            Dim wpt As FPWpt
                                            wpt = SetDestinationAirport(localeairport, False)
                                            If wpt IsNot Nothing Then
                                                wpt.TargetAltitude = arrLine(2)
                                                Me.Route.Add(wpt)
                                            End If
                                        End If
                                    End If

                                Case Else
                                    strID = arrLine(0)


                            End Select

                        End If

                    End While


                Catch ex As Exception
                    ' Any exception, such as a malformed number, stops reading at that line;
                    ' waypoints already added are kept and the Finally block still runs.
                    Trace.WriteLine("Error occured while reading AISTrack file : ")
                    Trace.WriteLine(ex.ToString)

                Finally


                    ' This block runs on normal completion, on the ADEP Return and after an
                    ' exception alike.
                    parser.Close()

                    ' Starting at index 1, each waypoint gets its distance from the previous one,
                    ' so the first keeps its existing TrackDistance. With zero or one waypoint the
                    ' loop does not run.
                    For i = 1 To Me.ActiveRouteWpts.Count - 1
                        Me.ActiveRouteWpts(i).TrackDistance = Geo.GetDistanceNM(Me.ActiveRouteWpts(i).Position, Me.ActiveRouteWpts(i - 1).Position)
                    Next
                    ' Cruise altitude is the highest altitude the file gives an en-route waypoint
                    ' (Route holds only the airports here, the destination last at its elevation).
                    Dim last_global_wpt As FPWpt = Me.ActiveRouteWpts.OrderBy(Function(x) x.TargetAltitude).Select(Function(y) y).LastOrDefault
                    ' Sorting ascending and taking the last gives the highest altitude. For
                    ' example, 3000, 35000 and 12000 yield 35000. An empty list gives Nothing and
                    ' leaves CruiseAltitude unchanged.
                    If last_global_wpt IsNot Nothing Then
                        Me.CruiseAltitude = last_global_wpt.TargetAltitude
                    End If

                    ' The route is rebuilt only after all waypoints, airports and the cruise
                    ' altitude are in place.
                    BuildFPRoute(False)

                    gFlightPlanLoading = False
                End Try


            End If

        End If

    End Sub

    ''' <summary>
    ''' The whole file text is built in memory and then written in one step, replacing any existing
    ''' file at the path.
    ''' </summary>
    Public Sub ExporttoTFDiFile(ByVal filePath As String)
        Dim strWaypointType As String
        Dim tmpList As List(Of FPWpt)

        Dim strContent As StringBuilder = New StringBuilder

        ' The header holds fixed lines plus departure, destination and cruise altitude; the
        ' trailing words on each line are fixed text.
        strContent.AppendLine("A")
        strContent.AppendLine("1100")
        strContent.AppendLine("ADEP " & Me.DepartureAirportICAOCode & " Departs")
        strContent.AppendLine("ADES " & Me.DestinationAirportICAOCode & " Arrives")
        strContent.AppendLine("ALT " & Me.CruiseAltitude.ToString() & " Cruise Altitude")
        strContent.AppendLine("11000")

        'waypoints

        'SIDs and STARs may be defined as named fixes between the direct-to entries.
        '    When gExportSIDSTARWaypoints is set, these fix waypoints of the planned
        '    departure and arrival are kept in the export file content

        tmpList = New List(Of FPWpt)

        ' Both filters drop UserDefined waypoints; when the flag is False, waypoints whose Via
        ' starts with SID or STAR are dropped too.
        If gExportSIDSTARWaypoints = True Then
            tmpList = Route.Where(Function(x) (x.Type <> FPWaypointType.UserDefined)).Select(Function(y) y).ToList()
        Else
            tmpList = Route.Where(Function(x) (x.Type <> FPWaypointType.UserDefined) And Not (x.Via.StartsWith("SID") Or x.Via.StartsWith("STAR"))).Select(Function(y) y).ToList()

        End If

        For Each wpt As FPWpt In tmpList

            strWaypointType = ""

            ' Direct-to waypoints, and procedure waypoints when the flag is set, use the short
            ' line form without an airway field; all others fall through to the airway form below.
            If wpt.Via = "DCT" OrElse (gExportSIDSTARWaypoints = True AndAlso (wpt.Via.StartsWith("SID") OrElse wpt.Via.StartsWith("STAR") OrElse
                    wpt.Via.StartsWith("APP") OrElse wpt.Via.StartsWith("APPTRANS") OrElse wpt.Via.StartsWith("DEPTRANS") OrElse
                    wpt.Via.StartsWith("DEP") OrElse wpt.Via.StartsWith("RWY"))) Then

                ' Fix-like types map to 11, VOR and NDB types to 3, and other airports to 28. The
                ' departure and destination airports leave the code empty, so they are not
                ' repeated after the header.
                Select Case wpt.Type

                    Case FPWaypointType.Waypoint, FPWaypointType.Terminal_Waypoint,
                        FPWaypointType.Named, FPWaypointType.UnNamed, FPWaypointType.ArcAnchor, FPWaypointType.TERP_Leg
                        strWaypointType = "11"
                    Case FPWaypointType.VOR, FPWaypointType.NDB, FPWaypointType.Terminal_NDB
                        strWaypointType = "3"
                    Case FPWaypointType.Airport
                        If wpt.Identifier <> DepartureAirportICAOCode Then
                            If wpt.Identifier <> DestinationAirportICAOCode Then
                                strWaypointType = "28"
                            End If
                        End If

                    Case FPWaypointType.UserDefined
                        strWaypointType = "2"

                End Select

                ' An empty type code writes no line for this waypoint.
                If String.IsNullOrEmpty(strWaypointType) = False Then

                    strContent.AppendLine("11000 " & strWaypointType & " " & wpt.Identifier & " " & wpt.Position.Latitude & " " & wpt.Position.Longitude & " Expiry_data 0")

                End If

            Else

                ' Airway waypoints always use code 11 with an extra field chosen from the first
                ' letter of Via. For example, "J80" gives "F", "V23" gives "000" and an unlisted
                ' letter also gives "000".
                strWaypointType = "11"

                Dim strLSXXaltitude As String = ""
                Select Case wpt.Via.First
                    Case "A"c, "T"c, "V"c
                        strLSXXaltitude = "000"
                    Case "J"c, "Q"c, "U"c
                        strLSXXaltitude = "F"
                    Case Else
                        strLSXXaltitude = "000"
                End Select

                strContent.AppendLine("11000 " & strWaypointType & " " & strLSXXaltitude & " " & wpt.Identifier & " " & wpt.Position.Latitude & " " & wpt.Position.Longitude & " " & wpt.Via & " Expiry_data 0")

            End If

        Next

        ' Every file ends with the same fixed type-28 line followed by the end marker.
        strContent.AppendLine("28000 0 Unknown_F_type Waypoint(string) 0")

        strContent.AppendLine("99000 END_Off_Data")

        ' False opens the file for overwrite, and ISO-8859-1 fixes the byte encoding of all text
        ' written.
        Using writer As StreamWriter = New StreamWriter(filePath, False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            writer.Write(strContent.ToString())
            writer.Close()

        End Using

        ' The message names only the file, not its folder.
        PublishPhrase("The flight plan of " + Path.GetFileName(filePath) + " has been exported to the output folder", Color.Aqua)

    End Sub

    ''' <summary>
    ''' Builds a sign, zero padding and the absolute value followed by "00". For example, 35 gives
    ''' "+003500", 5 gives "+000500" and 1234 gives "+123400".
    ''' </summary>
    Private Function GetAltitude(intAltitude As Integer) As String

        Dim strResult As New StringBuilder
        Dim intAltitudeAbs As Integer

        ' + or -
        If intAltitude > 0 Then
            strResult.Append("+")
        Else
            strResult.Append("-")
        End If

        intAltitudeAbs = Math.Abs(intAltitude)
        If intAltitudeAbs < 1000 Then
            strResult.Append("0")
        End If

        If intAltitudeAbs < 100 Then
            strResult.Append("0")
        End If

        If intAltitudeAbs < 10 Then
            strResult.Append("0")
        End If

        If intAltitudeAbs < 1 Then
            strResult.Append("0")
        End If

        strResult.Append(intAltitudeAbs.ToString() + "00")

        Return strResult.ToString()

    End Function

    Public ReadOnly Property MinimumSafeAltitude() As Integer
        Get
            Dim wpt As FPWpt

            ' For a non-empty Route, the FPWpt entries are ordered by IndexInPlan and the
            ' highest-indexed one supplies the value; an empty Route returns -1.
            If Me.Route.Count > 0 Then
                wpt = Me.Route.Where(Function(x) TypeOf x Is FPWpt).Select(Function(y) y).OrderBy(Function(z) z.IndexInPlan).LastOrDefault

                Return wpt.MinSafeAltitude

            End If

            Return -1
        End Get
    End Property

End Class
