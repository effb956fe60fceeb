' Imports flight plans from two outside formats: the tab-separated Aerosoft FLP file and the
' space-separated X-Plane FMS file, whose second line decides whether the X-Plane 10 or the
' X-Plane 11 reader handles it. Each reader clears the plan and reads the file line by line. While
' reading, it keeps procedure names and runway strings in locals and appends route points to
' ActiveRouteWpts; only after the last line does it create the SID, STAR and approach plans and
' call BuildFPRoute. gFlightPlanLoading is held True while lines are read. FLP user waypoints and
' X-Plane 11 fix lines are matched to the navigation data by name near a position, falling back to
' a named fix at the file's coordinates when none lies within half a nautical mile.
Imports System.IO
Imports P2A2021.Geo
Imports Microsoft.VisualBasic.FileIO

Partial Public Class FltPlan

    ''' <summary>
    ''' Highest Order among the waypoints of the last X-Plane 11 import, stored only when that
    ''' maximum is above zero, so an import whose waypoints all have Order 0 leaves the earlier
    ''' value in place.
    ''' </summary>
    Private mMaxWptOrder As Integer

    ''' <summary>
    ''' Reads an Aerosoft FLP file, in which each line is a key followed by tab-separated values.
    ''' Nothing happens unless the file exists and its name ends in .FLP, in any case; otherwise the
    ''' current plan is left untouched.
    ''' </summary>
    Public Sub ImportFromAerosoft_FLP(ByVal filePath As String)

        Dim parts As String()
        Dim thisWp As NavFix
        Dim SIDName As String
        Dim STARName As String
        Dim STARTrans As String
        Dim APPName As String
        Dim newFPW As FPWpt
        Dim flds As String()
        Dim AirwayName As String
        Dim depRW As String
        Dim arrRW As String
        Dim fromWpName As String
        Dim FPRouteAirway As Airway
        Dim WayP1, wayp2 As NavFix

        If File.Exists(filePath) Then

            If filePath.ToUpper.EndsWith(".FLP") Then

                ' Cleared before reading, so the import replaces the plan rather than adding to
                ' it.
                ClearFlightPlan()

                Using reader As New TextFieldParser(filePath)
                reader.TextFieldType = FieldType.Delimited
                ' Chr(9) is the tab, so parts(0) is the key and parts(1) its value.
                reader.Delimiters = New String() {Chr(9)}
                gFlightPlanLoading = True
                Dim userWptName As String = ""
                While Not reader.EndOfData
                    parts = reader.ReadFields
                    ' This first Select handles the header keys; the Select Case True below also
                    ' runs on every line and handles the route-point and user-waypoint keys by
                    ' prefix.
                    Select Case parts(0)
                        Case "DEPARTURE_ADI"
                            Dim dep As Airport = FlightData.GetAirport(parts(1), True, True)
                            SetDepartureAirport(dep, False)
                        Case "ARRIVAL_ADI"
                            Dim dest As Airport = FlightData.GetAirport(parts(1), True, True)
                            SetDestinationAirport(dest, False)
                        Case "DEPARTURE_SID_PROC"
                            ' The runway is what remains of the procedure value once the departure
                            ' ICAO code is cut out, e.g. EDDF25C with departure EDDF gives 25C, so
                            ' this relies on the departure airport being set by an earlier line.
                            depRW = parts(1).Replace(DepartureAirportICAOCode, "")
                        Case "ARRIVAL_STAR_PROC"
                            arrRW = parts(1).Replace(DestinationAirportICAOCode, "")
                        Case "ARRIVAL_APP"
                            If Not String.IsNullOrEmpty(parts(1)) Then
                                ' When the arrival runway is known it is cut out of the approach
                                ' value, e.g. ILS25L with runway 25L leaves ILS; this needs
                                ' ARRIVAL_STAR_PROC on an earlier line.
                                APPName = If(String.IsNullOrEmpty(arrRW), parts(1), parts(1).Replace(arrRW, ""))
                            Else
                                ' An empty approach value also clears any approach insert point
                                ' already read.
                                STARTrans = ""
                            End If
                        Case "SID"
                            SIDName = parts(1)
                        Case "STAR"
                            STARName = parts(1)
                        Case "APPROACH_INSERT_POINT"
                            STARTrans = parts(1)
                        Case "RTE"
                            Name = parts(1)
                    End Select

                    Select Case True
                        Case parts(0).StartsWith("RTEPT")
                            ' A route point spans several lines: a key with neither fix-name
                            ' marker carries the airway name, baroWay1Name the entry fix, and
                            ' baroWay2Name the exit fix, which triggers the lookup, so the other
                            ' two must come before it.
                            If parts(0).Contains("baroWay1Name") Then
                                fromWpName = parts(1)
                            ElseIf parts(0).Contains("baroWay2Name") Then
                                Dim toWpName As String = parts(1)
                                ' The entry fix is sought near the departure airport and the exit
                                ' fix near the destination, so both airports must already be set.
                                WayP1 = FlightData.GetNearestNavFix(fromWpName, DepartureAirport.Position)
                                wayp2 = FlightData.GetNearestNavFix(toWpName, DestinationAirport.Position)
                                FPRouteAirway = FlightData.GetAirway(AirwayName, WayP1.Identifier, wayp2.Identifier)
                                ' With an airway matching both fixes, the whole segment goes
                                ' through AddAirway; otherwise the two fixes are added as plain
                                ' waypoints.
                                If FPRouteAirway IsNot Nothing Then
                                    AddAirway(WayP1, wayp2, FPRouteAirway)
                                Else
                                    If ActiveRouteWpts.Count > 0 Then
                                        ' When consecutive direct segments share a fix, e.g. A to
                                        ' B then B to C, only C is appended for the second, so B
                                        ' does not appear twice.
                                        If ActiveRouteWpts.Last.Identifier = WayP1.Identifier Then
                                            newFPW = New FPWpt(wayp2)
                                            ActiveRouteWpts.Add(newFPW)
                                            Continue While
                                        End If
                                    End If
                                    newFPW = New FPWpt(WayP1)
                                    ActiveRouteWpts.Add(newFPW)
                                    newFPW = New FPWpt(wayp2)
                                    ActiveRouteWpts.Add(newFPW)
                                End If
                            Else
                                AirwayName = parts(1)
                            End If
                        Case parts(0).StartsWith("USERWPT")
                            ' The name line (its key holds "Name", as the route-point keys'
                            ' fix names do) comes before the coordinates line.
                            If Not parts(0).ToUpper.Contains("NAME") Then
                                ' The value is lat,lon and is parsed with the invariant culture,
                                ' so the decimal point is read the same under every locale.
                                flds = parts(1).Split(","c)
                                Dim FLPWpt As GeoPoint = New GeoPoint(Single.Parse(flds(0), System.Globalization.CultureInfo.InvariantCulture), Single.Parse(flds(1), System.Globalization.CultureInfo.InvariantCulture))
                                ' The name comes from the preceding name line, which is kept in
                                ' userWptName across iterations.
                                thisWp = FlightData.GetNearestNavFix(userWptName, FLPWpt)
                                ' A user waypoint that is no fix of the navigation data (or only a
                                ' distant one) is kept as a named point at its coordinates, as the
                                ' X-Plane 11 import does.
                                If thisWp Is Nothing OrElse GetDistanceNM(FLPWpt, thisWp.Position) > 0.5 Then
                                    thisWp = New NavFix With {.Identifier = userWptName, .Type = NavFixType.Named, .Position = FLPWpt, .MagVar = 0}
                                End If
                                newFPW = New FPWpt(thisWp)
                                ActiveRouteWpts.Add(newFPW)
                            Else
                                userWptName = parts(1)
                                ' Only seven-character names go through InsertIntoFMSName; others
                                ' are kept as read.
                                If userWptName.Length = 7 Then
                                    userWptName = InsertIntoFMSName(userWptName)
                                End If
                            End If
                    End Select
                End While
                End Using

                ' Procedures are built only after the whole file is read, since their names,
                ' runways and airports come from separate lines.
                If String.IsNullOrEmpty(SIDName) = False Then
                    ' Concatenating with an empty string turns a runway that was never read
                    ' (Nothing) into an empty string.
                    ActiveSIDPlan = DepartureAirport.CreateSIDPlan("" & depRW, SIDName, "")
                End If
                If String.IsNullOrEmpty(STARName) = False Then
                    ActiveSTARPlan = DestinationAirport.CreateSTARPlan("" & arrRW, STARName, "")
                End If

                If String.IsNullOrEmpty(APPName) = False Then
                    ' The approach is built from the STAR plan just created, so the STAR step must
                    ' stay before this one.
                    ActiveApproachPlan = Me.DestinationAirport.CreateRecommendedApproachPlan("" & arrRW, APPName, Me, ActiveSTARPlan)
                End If
                If String.IsNullOrEmpty(STARTrans) = False Then
                    ' The insert point is applied only when an approach plan exists; without one
                    ' it is dropped.
                    If Not ActiveApproachPlan Is Nothing Then
                        ActiveApproachPlan.SetTransition(STARTrans)
                    End If
                End If

                ' The route is built once, from the airports, procedures and ActiveRouteWpts
                ' gathered above.
                BuildFPRoute(False)

                gFlightPlanLoading = False

            End If
        End If

    End Sub


    ''' <summary>
    ''' Chooses between the X-Plane 10 and X-Plane 11 readers from the file's second line; like the
    ''' FLP import, it ignores missing files and other extensions.
    ''' </summary>
    Public Sub ImportFromXPlaneFMSFile(ByVal filePath As String)

        If File.Exists(filePath) Then

            If filePath.ToUpper.EndsWith(".FMS") Then

                ClearFlightPlan()

                Dim thisFile As New FileInfo(filePath)
                ' Drops the four-character extension, e.g. KSEA-KSFO.fms gives the plan name
                ' KSEA-KSFO.
                Me.Name = thisFile.Name.Substring(0, thisFile.Name.Length - 4)
                Dim reader As New TextFieldParser(filePath)
                reader.TextFieldType = FieldType.Delimited
                reader.Delimiters = New String() {" "}

                Dim fields As String()
                ' The first line is read and discarded.
                reader.ReadFields()

                fields = reader.ReadFields 'should be the most interesting.

                'check if it is an XPlane11 FMS file
                Dim XP11Fields = From c In fields Where c.Length > 0
                ' Blank fields are dropped because runs of spaces yield empty fields. A second
                ' line of exactly "1100" and "version" (any case) marks the X-Plane 11 format, and
                ' anything else is read as X-Plane 10.
                If XP11Fields.Count = 2 Then
                    If XP11Fields(0) = "1100" Then
                        If XP11Fields(1).ToLower = "version" Then
                            ' The parser is closed before either reader runs, since the chosen
                            ' reader is given only the path and reads the file from its first
                            ' line.
                            reader.Close()
                            reader.Dispose()
                            ImportFromXPlane11FMSFile(filePath)
                            Exit Sub
                        End If
                    End If
                End If

                reader.Close()
                reader.Dispose()
                ImportFromXPlane10FMSFile(filePath)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads a space-delimited X-Plane 11 FMS file. Each line's first field is the key (the file's
    ''' own keys, ADEP, ADES, ..., and its numbered fix lines: 1 airport, 2 NDB, 3 VOR, 11 fix, 28
    ''' lat/lon), the second is the identifier, and later fields hold the via, the altitude and
    ''' coordinates.
    ''' </summary>
    Public Sub ImportFromXPlane11FMSFile(ByVal filePath As String)

        If File.Exists(filePath) Then

            If filePath.ToUpper.EndsWith(".FMS") Then

                ClearFlightPlan()

                Dim newFPWpt As FPWpt

                Dim thisFile As New FileInfo(filePath)
                ' The plan is marked enroute before any line is read.
                Type = FlightPlanType.Enroute
                Me.Name = thisFile.Name.Substring(0, thisFile.Name.Length - 4)
                Dim reader As New TextFieldParser(filePath)
                reader.TextFieldType = FieldType.Delimited
                reader.Delimiters = New String() {" "}

                Dim fields As String()
                Dim DepartureRW As String = ""
                Dim ApproachName As String = ""
                Dim SIDEntry As String = ""
                Dim SIDName As String = ""
                Dim STARName As String = ""
                Dim STAREntry As String = ""
                Dim ApproachRW As String = ""
                Dim ApproachEntry As String = ""

                Try
                    ' An exception while reading ends the loop and is only traced; waypoints added
                    ' before it stay, the loading flag is reset, and the route below is still
                    ' built.
                    gFlightPlanLoading = True

                    While Not reader.EndOfData
                        fields = reader.ReadFields
                        ' Runs of spaces produce empty fields, so only non-empty ones are indexed:
                        ' pairs(0) is the key, pairs(1) the identifier, pairs(2) the via, pairs(3)
                        ' the altitude, and pairs(4) and pairs(5) the latitude and longitude.
                        Dim pairs = From c In fields Where c.Length > 0
                        ' Lines with one field or none are skipped.
                        If pairs.Count > 1 Then
                            Dim Wpt As String = pairs(1)
                            ' The via defaults to DIRECT when the line has no third field or that
                            ' field is (null).
                            Dim Terminator As String = "DIRECT"
                            If pairs.Count > 2 Then
                                If pairs(2) <> "(null)" Then
                                    Terminator = pairs(2)
                                End If
                            End If
                            Select Case pairs(0)

                                Case "DEPARTURE", "ADEP"
                                    SetDepartureAirportByCode(pairs(1), False)
                                Case "DESTINATION", "ADES"
                                    SetDestinationAirportByCode(pairs(1), False)
                                Case "TRANSITION", "SIDTRANS"
                                    SIDEntry = pairs(1)
                                Case "SID"
                                    SIDName = pairs(1)
                                Case "RUNWAY", "DEPRWY"
                                    ' The file names runways RW28R, the navigation data 28R.
                                    DepartureRW = pairs(1).Replace("RW", "")
                                Case "APPRWY", "DESRWY"
                                    ' Stripped like the departure runway; this runway feeds the
                                    ' STAR plan as well as the approach.
                                    ApproachRW = pairs(1).Replace("RW", "")
                                Case "STAR"
                                    STARName = pairs(1)
                                Case "STARTRANS"
                                    STAREntry = pairs(1)
                                Case "APPROACH", "APP"
                                    ApproachName = pairs(1)
                                Case "APPTRANS"
                                    ApproachEntry = pairs(1)
                                Case "ENRTRTE", "1"

                                    ' The departure and destination airports are already held by
                                    ' the plan, so only other airports on the route become
                                    ' waypoints.
                                    If pairs(1) <> DepartureAirportICAOCode Then
                                        If pairs(1) <> DestinationAirportICAOCode Then
                                            Dim ap As Airport = FlightData.GetAirport(pairs(1), False, True)
                                            If ap IsNot Nothing Then
                                                newFPWpt = New FPWpt(ap)
                                                newFPWpt.TargetAltitude = CInt(pairs(3))
                                                newFPWpt.Via = Terminator
                                                ActiveRouteWpts.Add(newFPWpt)
                                            End If
                                        End If
                                    End If
                                Case "ENRTFIX", "11"
                                    Dim eWpt As GeoPoint = New GeoPoint
                                    eWpt.Latitude = Single.Parse(pairs(4), System.Globalization.CultureInfo.InvariantCulture)
                                    eWpt.Longitude = Single.Parse(pairs(5), System.Globalization.CultureInfo.InvariantCulture)
                                    Dim thisFix As FPWpt
                                    ' Seven-character identifiers are resolved by GetUserWpt and
                                    ' added directly; if it returns Nothing, the line is dropped.
                                    If Wpt.Length = 7 Then
                                        thisFix = GetUserWpt(Wpt)
                                        If thisFix IsNot Nothing Then 'identifier can be a VOR, NDB, FIX, etc
                                            thisFix.TargetAltitude = CInt(pairs(3))
                                            thisFix.Via = Terminator
                                            ActiveRouteWpts.Add(thisFix)
                                        End If
                                    Else
                                        Dim nr As NavFix = FlightData.GetNearestNavFix(Wpt, eWpt)
                                        'this is thrown off in oceanic regions (110E, Indonesia)
                                        ' the problem is that GetNearestNavFix does not use a max range
                                        If nr Is Nothing OrElse (nr IsNot Nothing AndAlso GetDistanceNM(eWpt, nr.Position) > 0.5) Then
                                            nr = New NavFix With {.Identifier = pairs(1), .Type = NavFixType.Named, .Position = eWpt, .MagVar = 0}
                                        End If
                                        ' Unlike the other branches, nothing is added to
                                        ' ActiveRouteWpts here; only the FPWpt that AddWaypoint
                                        ' returns gets the altitude and via.
                                        thisFix = AddWaypoint(nr)
                                        If thisFix IsNot Nothing Then 'identifier can be a VOR, NDB, FIX, etc
                                            thisFix.TargetAltitude = CInt(pairs(3))
                                            thisFix.Via = Terminator
                                        End If
                                    End If
                                Case "", "28"
                                    Dim llPos As GeoPoint = New GeoPoint With {.Latitude = Single.Parse(pairs(4), System.Globalization.CultureInfo.InvariantCulture), .Longitude = Single.Parse(pairs(5), System.Globalization.CultureInfo.InvariantCulture)}
                                    ' Lat/lon points get no navigation-data lookup: the identifier
                                    ' and coordinates from the file are used as they are.
                                    Dim llWpt As FPWpt = New FPWpt With {.Identifier = pairs(1), .TargetAltitude = CInt(pairs(3)), .Position = llPos}
                                    llWpt.Via = Terminator
                                    ActiveRouteWpts.Add(llWpt)
                                Case "ENRTVOR", "3"
                                    Dim eWpt As GeoPoint = New GeoPoint
                                    eWpt.Latitude = Single.Parse(pairs(4), System.Globalization.CultureInfo.InvariantCulture)
                                    eWpt.Longitude = Single.Parse(pairs(5), System.Globalization.CultureInfo.InvariantCulture)
                                    ' A VOR not found in the navigation data is dropped, with no
                                    ' named-point fallback such as fix lines have.
                                    Dim thisVOR As VOR = FlightData.GetNearestVOR(Wpt, eWpt)
                                    If thisVOR IsNot Nothing Then
                                        Dim FPWptV As FPWpt = AddWaypoint(thisVOR)
                                        If FPWptV IsNot Nothing Then
                                            FPWptV.TargetAltitude = CInt(pairs(3))
                                            FPWptV.Via = Terminator
                                            ' Fills in the file's coordinates when the added
                                            ' waypoint has no position of its own.
                                            If FPWptV.Position.IsEmpty Then
                                                FPWptV.Position = eWpt
                                            End If
                                        End If
                                    End If

                                Case "ENRTNDB", "2"
                                    Dim eWpt As GeoPoint = New GeoPoint
                                    eWpt.Latitude = Single.Parse(pairs(4), System.Globalization.CultureInfo.InvariantCulture)
                                    eWpt.Longitude = Single.Parse(pairs(5), System.Globalization.CultureInfo.InvariantCulture)
                                    ' Handled like VOR lines, except that the position is never
                                    ' replaced with the file's coordinates.
                                    Dim thisNDB As NDB = FlightData.GetNearestNDB(Wpt, eWpt)
                                    If thisNDB IsNot Nothing Then
                                        Dim FPWptN As FPWpt = AddWaypoint(thisNDB)
                                        If FPWptN IsNot Nothing Then
                                            FPWptN.TargetAltitude = CInt(pairs(3))
                                            FPWptN.Via = Terminator
                                        End If
                                    End If


                            End Select
                        End If
                    End While

                    'Now that all data has been read, fill in all off the proc related data
                    If String.IsNullOrEmpty(SIDName) = False Then
                        ' The SID is built after the loop, so its name, entry and runway can come
                        ' from any lines of the file.
                        ActiveSIDPlan = New SIDPlan
                        ActiveSIDPlan.InitSID(DepartureAirport, SIDName, SIDEntry, DepartureRW)
                    End If

                    If String.IsNullOrEmpty(STARName) = False Then
                        ' The STAR takes the approach runway, so both arrival procedures refer to
                        ' the same runway.
                        ActiveSTARPlan = New STARPlan(DestinationAirport, ApproachRW, STARName, STAREntry)
                    End If

                    If String.IsNullOrEmpty(ApproachName) = False Then
                        ActiveApproachPlan = New ApproachPlan
                        ActiveApproachPlan.InitApproach(DestinationAirport, ApproachName, ApproachEntry, ApproachRW)
                    End If

                Catch ex As Exception
                    Trace.WriteLine("Error importing XPlane FMS file")
                    Trace.WriteLine(ex.ToString)
                Finally
                    gFlightPlanLoading = False
                    reader.Close()
                End Try

                If ActiveRouteWpts.Count > 0 Then
                    ' Order values are taken as they stand after the import; a maximum of zero or
                    ' less leaves mMaxWptOrder unchanged.
                    Dim maxOrder As Integer = ActiveRouteWpts.Select(Function(x) x.Order).Max
                    If maxOrder > 0 Then
                        mMaxWptOrder = maxOrder
                    End If
                    ' Each waypoint's TrackDistance is its distance from the one before it, e.g.
                    ' with three waypoints the second gets the leg from the first and the third
                    ' the leg from the second; the first keeps whatever it had.
                    For i As Integer = 1 To ActiveRouteWpts.Count - 1
                        ActiveRouteWpts(i).TrackDistance = GetDistanceNM(ActiveRouteWpts(i).Position, ActiveRouteWpts(i - 1).Position)
                    Next
                End If
                ' Runs even after a read error, on whatever was gathered up to it.
                BuildFPRoute(False)
            End If
        End If
    End Sub
End Class
