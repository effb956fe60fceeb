' Writes a flight plan out as a text file: a resource header, then numbered "1 "-prefixed lines
' built from this plan's name, description, type, cruise altitude, departure and destination
' airports and route waypoints. The whole text is assembled in a StringBuilder and written to disk
' in one step at the end. The global flag P2A2021.gExportSIDSTARWaypoints chooses which waypoint
' list is exported: ActiveRouteWpts, or the full Route including terminal procedure legs.
' Departure is written as waypoint 0 and the destination as the last, with route waypoints
' numbered between them.
#Region "Imports"

Imports System.IO
Imports System.Text
Imports P2A2021.FsDb.EntityFramework

#End Region ' Imports

Partial Public Class FltPlan

#Region " Waypoints / Flight Plan"

    ''' <summary>
    ''' Assumes DepartureAirport and DestinationAirport are set and their positions have values,
    ''' because their coordinates and elevations are read without checks.
    ''' </summary>
    Public Sub ExportToFS9File(FilePath As String)
        Dim FpString As New StringBuilder

        FpString.AppendLine(My.Resources.FlightPlanFS9Header)
        FpString.AppendLine("1")
        FpString.AppendLine("1 " & Name)
        ' With no description, the line falls back to "DEP,DEST"; for example, departure EGLL and
        ' destination LFPG give "1 EGLL,LFPG".
        If String.IsNullOrEmpty(Description) Then
            FpString.AppendLine("1 " & DepartureAirportICAOCode & Chr(44) & DestinationAirportICAOCode)
        Else
            FpString.AppendLine("1 " & Description)
        End If
        ' Writes the enum member name of Type, not its numeric value.
        FpString.AppendLine("1 " & System.Enum.GetName(GetType(FlightPlanType), Type))
        FpString.AppendLine("1")
        FpString.AppendLine("1 " & CruiseAltitude.ToString)
        FpString.AppendLine("1 " & DepartureAirportICAOCode & Chr(44) & Geo.DecLatToDeg(DepartureAirport.Position.Latitude.Value, False, False) & Chr(44) & Geo.DecLonToDeg(DepartureAirport.Position.Longitude.Value, False, False) & Chr(44) & _
            FormatElevation(CInt(DepartureAirport.ElevationFt)))
        ' The runway line is written only when an active departure runway exists, so the lines
        ' that follow can sit one line earlier. A "RW" prefix is removed from the runway name.
        If DepartureAirport.ActiveDepartureRunway IsNot Nothing Then
            FpString.AppendLine("1 " & DepartureAirport.ActiveDepartureRunway.Name.Replace("RW", ""))
        End If

        FpString.AppendLine("1 " & DestinationAirportICAOCode & Chr(44) & Geo.DecLatToDeg(DestinationAirport.Position.Latitude.Value, False, False) & Chr(44) & Geo.DecLonToDeg(DestinationAirport.Position.Longitude.Value, False, False) & Chr(44) & _
            FormatElevation(CInt(DestinationAirport.ElevationFt)))
        FpString.AppendLine("1 " & DepartureAirport.Name)
        FpString.AppendLine("1 " & DestinationAirport.Name)
        ' Departure is waypoint 0. Chr(34) is a double quote and Chr(44) a comma, so the line
        ' starts 1 0"ICAO","ICAO", then the coordinates and elevation, a closing quote and four
        ' empty trailing fields.
        FpString.AppendLine("1 0" & Chr(34) & DepartureAirportICAOCode & Chr(34) & Chr(44) & Chr(34) & DepartureAirportICAOCode & Chr(34) & Chr(44) & _
            Geo.DecLatToDeg(DepartureAirport.Position.Latitude.Value, False, False) & Chr(44) & Geo.DecLonToDeg(DepartureAirport.Position.Longitude.Value, False, False) & _
            Chr(44) & FormatElevation(CInt(DepartureAirport.ElevationFt)) & _
            Chr(34) & Chr(44) & Chr(44) & Chr(44) & Chr(44))

        ' Starts at 1 because 0 is the departure entry. It is raised only after a line is fully
        ' written, so skipped waypoints leave no gaps in the numbering.
        Dim WptCount = 1
        If Not P2A2021.gExportSIDSTARWaypoints Then
            ' Waypoints with an empty identifier are dropped before the loop, and the list is
            ' copied with ToList.
            For Each wpt In ActiveRouteWpts.Where(Function(w) Not String.IsNullOrEmpty(w.Identifier)).Select(Function(w) w).ToList
                If wpt.Type = FPWaypointType.TOD Then Continue For
                Dim WptElev = 0
                ' Strips the marker characters *, # and ! from the identifier, so "ABC*" is
                ' written as "ABC".
                Dim myIdentifier = wpt.Identifier.Replace("*", "").Replace("#", "").Replace("!", "")
                ' Each waypoint's type marker is appended right after the second identifier, with
                ' no separator in between.
                FpString.Append("1 " & CStr(WptCount) & Chr(34) & myIdentifier & Chr(34) & Chr(44) & Chr(34) & myIdentifier & Chr(44))

                Select Case wpt.Type
                    Case FPWaypointType.Airport, FPWaypointType.Runway
                        FpString.Append(Chr(34))
                        ' Tag is read late-bound here, so its runtime object must expose
                        ' Elevation.
                        WptElev = wpt.Tag.Elevation
                    Case FPWaypointType.VOR
                        FpString.Append("VOR-")
                        WptElev = DirectCast(wpt.Tag, VOR).Elevation.Value
                    Case FPWaypointType.NDB, FPWaypointType.Terminal_NDB
                        FpString.Append("NDB-")
                        WptElev = DirectCast(wpt.Tag, NDB).Elevation.Value
                    ' Other waypoint types get the UWPT- marker and keep elevation 0.
                    Case Else
                        FpString.Append("UWPT-")
                End Select
                FpString.Append(Geo.DecLatToDeg(wpt.Position.Latitude.Value, False, False) & Chr(44) & Geo.DecLonToDeg(wpt.Position.Longitude.Value, False, False) & Chr(44) & _
                    FormatElevation(WptElev))
                ' Via is compared case-insensitively against DIRECT. A direct leg ends the line
                ' with an empty last field; any other value, including an empty one, is written as
                ' is.
                If Not wpt.Via.ToUpper = "DIRECT" Then
                    FpString.AppendLine(Chr(44) & wpt.Via)
                Else
                    FpString.AppendLine(Chr(44))
                End If
                WptCount += 1
            Next

        Else ' Include Departure and Arrival Terminal Waypoints
            For Each wpt In Route.Where(Function(w) Not String.IsNullOrEmpty(w.Identifier)).Select(Function(w) w).ToList
                ' Records where this waypoint's text starts, so a failure partway through can
                ' remove the half-written line.
                Dim LineStart = FpString.Length
                Try
                    ' Continue For inside the Try skips these types without raising WptCount.
                    If {FPWaypointType.Unknown, FPWaypointType.UserDefined, FPWaypointType.VFRPatternPoint, FPWaypointType.TOD, FPWaypointType.ArcSegment}.Contains(wpt.Type) Then Continue For
                    Dim WptElev = 0
                    Dim myIdentifier = wpt.Identifier.Replace("*", "").Replace("#", "").Replace("!", "")
                    FpString.Append("1 " & CStr(WptCount) & Chr(34) & myIdentifier & Chr(34) & Chr(44) & Chr(34) & myIdentifier & Chr(44))

                    Select Case wpt.Type
                        Case FPWaypointType.Airport, FPWaypointType.Runway
                            FpString.Append(Chr(34))
                            WptElev = wpt.Tag.Elevation
                        Case FPWaypointType.VOR
                            FpString.Append("VOR-")
                            WptElev = wpt.Tag.Elevation
                        Case FPWaypointType.NDB, FPWaypointType.Terminal_NDB
                            FpString.Append("NDB-")
                            WptElev = wpt.Tag.Elevation
                        Case FPWaypointType.TERP_Leg
                            ' For procedure legs the marker comes from the nearest NavFix found by
                            ' identifier and position. This lookup runs only when NavFix_Id is
                            ' present and nonzero. Elevation stays 0 on every path of this case.
                            If Not wpt.NavFix_Id Is Nothing AndAlso wpt.NavFix_Id <> 0 Then
                                Dim myNavFix As NavFix = FlightData.GetNearestNavFix(wpt.Identifier, wpt.Position)
                                If myNavFix IsNot Nothing Then
                                    Select Case myNavFix.Type
                                        Case NavFixType.Airport
                                            FpString.Append(Chr(34))
                                        Case NavFixType.NDB
                                            FpString.Append("NDB-")
                                        Case NavFixType.VORDME
                                            FpString.Append("VOR-")
                                        Case Else
                                            FpString.Append("UWPT-")
                                    End Select
                                Else
                                    FpString.Append("UWPT-")
                                End If
                            Else
                                FpString.Append("UWPT-")
                            End If
                        Case Else
                            FpString.Append("UWPT-")
                    End Select
                    FpString.Append(Geo.DecLatToDeg(wpt.Position.Latitude.Value, False, False) & Chr(44) & Geo.DecLonToDeg(wpt.Position.Longitude.Value, False, False) & Chr(44) & _
                        FormatElevation(WptElev))
                    If Not wpt.Via.ToUpper = "DIRECT" Then
                        ' Removes any SID:/STAR: prefix and surrounding spaces, so "SID: ABC1" is
                        ' written as "ABC1".
                        FpString.AppendLine(Chr(44) & wpt.Via.Replace("SID:", "").Replace("STAR:", "").Trim())
                    Else
                        FpString.AppendLine(Chr(44))
                    End If
                    WptCount += 1
                Catch ex As System.Exception
                    ' Cutting the builder back to LineStart discards the partial line. The
                    ' waypoint is logged and skipped, and the rest of the route is still exported.
                    FpString.Length = LineStart
                    Trace.WriteLine("Error Exporting Route Waypoints to FS9 File:")
                    Trace.WriteLine(ex.ToString)
                End Try
            Next
        End If
        ' The destination takes the next number after the last exported waypoint, using the same
        ' quoted layout as the departure line.
        FpString.AppendLine("1 " & CStr(WptCount) & Chr(34) & DestinationAirportICAOCode & Chr(34) & Chr(44) & Chr(34) & DestinationAirportICAOCode & Chr(34) & Chr(44) & _
                                       Geo.DecLatToDeg(DestinationAirport.Position.Latitude.Value, False, False) & Chr(44) & Geo.DecLonToDeg(DestinationAirport.Position.Longitude.Value, False, False) & _
                                       Chr(44) & FormatElevation(CInt(DestinationAirport.ElevationFt)) & Chr(34) & Chr(44) & Chr(44) & Chr(44) & Chr(44))
        ' Overwrites any existing file. With ASCII encoding, characters outside ASCII are written
        ' as "?".
        Using writer As New StreamWriter(FilePath, append:=False, encoding:=System.Text.Encoding.ASCII)
            writer.Write(FpString.ToString)
            writer.Close()
        End Using
        ' The status message is posted only after the file has been written.
        PublishPhrase("Flight Plan File " & Path.GetFileName(FilePath) & " Created.", Color.Aqua)
    End Sub
#End Region ' Waypoints / Flight Plan
End Class
