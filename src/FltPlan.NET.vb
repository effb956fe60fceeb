' Rebuilds the current flight plan from a semicolon-delimited flight plan file, reading it one
' record at a time with TextFieldParser. Header rows set the name, description, type, cruise
' altitude, departure and arrival. Each waypoint row is matched against FlightData navaids by
' identifier and position; when no close enough match exists, a temporary fix is built whose
' identifier ends in "_TMPC". The routing column of each waypoint is resolved to an airway or kept
' as a marked direct, and then AddWaypoint appends the waypoint. After parsing, a warning dialog
' is shown if Route holds any temporary fix.
Imports Microsoft.VisualBasic.FileIO

Partial Public Class FltPlan

    ''' <summary>
    ''' Returns silently, without clearing the current plan, unless the file exists and its last
    ''' three characters are "PLN" in any case; for example "trip.pln" passes.
    ''' </summary>
    Public Sub ImportFromFS9File(ByVal filePath As String)


        If Not System.IO.File.Exists(filePath) Then Exit Sub
        If filePath.Substring(filePath.Length - 3).ToUpper <> "PLN" Then Exit Sub

        'Clear before loading a new fp
        ClearFlightPlan()

        Dim myTextFieldParser As Microsoft.VisualBasic.FileIO.TextFieldParser
        Dim currentRow As String()
        myTextFieldParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(filePath)
        Using myTextFieldParser
        myTextFieldParser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
        myTextFieldParser.Delimiters = {";"}

        Do While myTextFieldParser.EndOfData <> True

            currentRow = myTextFieldParser.ReadFields

            ' Only rows that split into exactly a key and a value are handled; "cruisingAlt;35000"
            ' gives ("cruisingAlt", "35000"), while rows with no semicolon or with extra
            ' semicolons are skipped.
            If currentRow.Count = 2 Then
                Dim HasField = From itm In currentRow Where itm IsNot Nothing

                Select Case currentRow(0)

                    Case "title"
                        'Ignore title in flt file, all PLN have vfr-flightplan.
                    Case "NAME"
                        Name = currentRow(1)

                    Case "description"
                        Description = currentRow(1)

                    Case "type"
                        If currentRow(1) = "IFR" Then
                            Type = FlightPlanType.IFR
                        Else
                            Type = FlightPlanType.VFR
                        End If

                    Case "cruisingAlt"
                        ' Integer.Parse throws on a non-numeric value, which ends the import.
                        CruiseAltitude = Integer.Parse(currentRow(1))

                    Case "departureID"

                        ' An empty value skips the row and leaves the departure unchanged;
                        ' otherwise only the text before the first comma is used, trimmed.
                        If String.IsNullOrEmpty(currentRow(1)) Then Continue Do
                        Dim a() As String
                        a = Microsoft.VisualBasic.Strings.Split(currentRow(1), ",")
                        SetDeparture(a(0).Trim, False)

                    Case "destinationID"

                        If String.IsNullOrEmpty(currentRow(1)) Then Continue Do
                        Dim a() As String
                        a = Microsoft.VisualBasic.Strings.Split(currentRow(1), ",")
                        SetArrivalAirport(a(0).Trim, False)

                    Case Else

                        Dim wpt As FPWpt = Nothing

                        ' The waypoint value is comma-separated: index 1 is the identifier, 4 the
                        ' type, 5 and 6 latitude and longitude, 7 altitude, 8 routing. Index 4 is
                        ' read for every waypoint row, and the VOR, NDB and User cases also read
                        ' indexes 5 to 8.
                        If currentRow(0).StartsWith("waypoint") Then

                            Dim a() As String
                            a = Microsoft.VisualBasic.Strings.Split(currentRow(1), ",")

                            Dim FPWaypoint As String = a(1).Trim

                            ' Airport rows never produce a route waypoint because "Airport" has no
                            ' case below. The departure is recognised by a key ending in "0", and
                            ' the arrival is recognised by being the last record in the file.
                            If a(4).Trim = "Airport" Then 'Can happen only for departure and arrival 
                                If currentRow(0).EndsWith("0") Then
                                    SetDeparture(FPWaypoint, False)
                                End If

                                ' EndOfData is already true here when the row just read was the
                                ' last one in the file.
                                If myTextFieldParser.EndOfData = True Then
                                    SetArrivalAirport(FPWaypoint, False)
                                End If
                            End If

                            Dim strType As String = a(4).Trim
                            Select Case strType

                                Case "VOR"


                                    Dim Lat As Double = Geo.DegLatToDec(a(5).Trim)
                                    Dim Lon As Double = Geo.DegLonToDec(a(6).Trim)

                                    Dim GPos As New GeoPoint With {.Latitude = Lat, .Longitude = Lon}

                                    Dim vor As VOR = FlightData.GetNearestVOR(FPWaypoint, GPos)

                                    If vor IsNot Nothing Then
                                        ' A same-named VOR farther than 10 DistanceTo units away
                                        ' is replaced by a temporary VOR at the file position that
                                        ' keeps the found station's frequency, type and magnetic
                                        ' variation.
                                        If GPos.DistanceTo(vor.Position) > 10 Then ' candidate found is too far, so create it.
                                            vor = New VOR With {.Identifier = FPWaypoint & "_TMPC", .Name = FPWaypoint, .Frequency = vor.Frequency,
                                                                .Type = vor.Type, .Position = GPos, .MagVar = vor.MagVar}
                                        End If
                                    End If

                                    ' With no candidate at all, the temporary VOR gets frequency
                                    ' 0, type VOR_LOW and the altitude from index 7; Val returns 0
                                    ' for text that does not start with a number.
                                    If vor Is Nothing Then
                                        Dim alt As Double = Val(a(7).Trim)
                                        vor = New VOR With {.Identifier = FPWaypoint & "_TMPC", .Name = FPWaypoint, .Frequency = 0,
                                                                .Type = VORILSType.VOR_LOW, .Position = GPos, .Elevation = alt}
                                    End If

                                    wpt = New FPWpt(vor)

                                Case "NDB"

                                    Dim Lat As Double = Geo.DegLatToDec(a(5).Trim)
                                    Dim Lon As Double = Geo.DegLonToDec(a(6).Trim)

                                    Dim GPos As New GeoPoint With {.Latitude = Lat, .Longitude = Lon}

                                    Dim ndb As NDB = FlightData.GetNearestNDB(FPWaypoint, GPos)

                                    If ndb IsNot Nothing Then
                                        ' Same 10-unit rule as for VORs, keeping the found NDB's
                                        ' frequency and magnetic variation.
                                        If GPos.DistanceTo(ndb.Position) > 10 Then ' candidate found is too far, so create it.
                                            ndb = New NDB With {.Identifier = FPWaypoint & "_TMPC", .Name = FPWaypoint, .Frequency = ndb.Frequency, .Position = GPos, .MagVar = ndb.MagVar}
                                        End If
                                    End If

                                    If ndb Is Nothing Then
                                        Dim alt As Double = Val(a(7).Trim)
                                        ndb = New NDB With {.Identifier = FPWaypoint & "_TMPC", .Name = FPWaypoint, .Frequency = 0, .Position = GPos, .Elevation = alt}
                                    End If

                                    wpt = New FPWpt(ndb)

                                Case "User"

                                    Dim Lat As Double = Geo.DegLatToDec(a(5).Trim)
                                    Dim Lon As Double = Geo.DegLonToDec(a(6).Trim)

                                    Dim GPos As New GeoPoint With {.Latitude = Lat, .Longitude = Lon}

                                    'We create a fix (waypoint) based on the fs9 file content
                                    'Beware, FS9 does not handle LOC GPS fix
                                    If FPWaypoint.Length = 7 Then
                                        FPWaypoint = CreateNewIdent(Lat, Lon)
                                    End If

                                    Dim NF As NavFix = FlightData.GetNearestNavFix(FPWaypoint, GPos)

                                    ' User fixes use a tighter 1-unit match than the 10 units used
                                    ' for navaids.
                                    If NF Is Nothing OrElse GPos.DistanceTo(NF.Position) > 1 Then 'less than 1 mile then there is already a FIX with the same name.
                                        NF = New NavFix With {.Identifier = FPWaypoint & "_TMPC", .Position = GPos, .Type = NavFixType.Waypoint}
                                    End If

                                    wpt = New FPWpt(NF)

                            End Select

                            If wpt IsNot Nothing Then
                                If Not String.IsNullOrEmpty(a(8)) Then
                                    'First we try to find the Routing if any (AWY, SID, STAR)
                                    Dim strRouting As String = a(8).Trim
                                    Dim rte As Airway
                                    ' A temporary fix is absent from the database, so the airway
                                    ' is looked up by name alone; a real fix is also passed to the
                                    ' lookup.
                                    If wpt.Identifier.EndsWith("_TMPC") Then
                                        rte = FlightData.GetAirway(strRouting)
                                    Else
                                        rte = FlightData.GetAirway(strRouting, wpt.Fix)
                                    End If

                                    ' An unresolved routing keeps its name with the "_TMPC"
                                    ' suffix, so "UN871" becomes "UN871_TMPC" and the waypoint
                                    ' gets no owner.
                                    If rte Is Nothing Then
                                        'Routing not found, it is a direct
                                        wpt.Via = strRouting & "_TMPC"
                                    Else
                                        wpt.Via = strRouting
                                        wpt.Owner = rte
                                        wpt.OwnerType = FPWptOwnerType.Route
                                    End If
                                Else
                                    ' An empty routing column means a direct leg.
                                    wpt.Via = "DCT"
                                End If

                                AddWaypoint(wpt)
                            End If

                        End If

                End Select
            End If
        Loop
        End Using

        ' Only waypoint identifiers are checked, so an unresolved airway on a fix that was found
        ' in the database does not trigger this warning.
        If Route.FindAll(Function(x) x.Identifier.EndsWith("_TMPC")).Count > 0 Then
            Dim r As DialogResult = MessageBox.Show(Me, "Temporary Fixes have been used because they were not found in the Database." &
                                                    vbNewLine & "Before Saving the flightplan, you will have to assign real World Fixes." &
                                                    vbNewLine & "No guarantee the loaded PLN plan is correct.", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

    End Sub


End Class
