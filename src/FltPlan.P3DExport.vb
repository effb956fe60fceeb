' Builds a flight plan as key=value text in a .pln-style layout and writes it to the given path. A
' header block comes first, then the departure airport entry. The waypoint entries that follow
' come from one of two lists, chosen by two global export flags, and the destination entry and a
' [GPS] section close the file. The isMSFS flag decides whether the leading "K" is stripped from a
' fixed set of airport codes and whether waypoint labels are cut to ten characters. All text
' collects in one StringBuilder and is written in a single pass at the end, replacing any existing
' file, after which a message naming the file is published.
Option Explicit On

Imports System.IO
Imports System.Text


Partial Public Class FltPlan
    ''' <summary>
    ''' Exports the Flight Plan to a ".pln" file similar to the MS Flight Simulator flight plan format
    ''' This is useful so that the flight plan can be imported into Prepar3D or Flight Simulator
    ''' </summary>
    Public Sub ExportToP3DFile(FilePath As String, isMSFS As Boolean)
        ' Nothing touches the disk until the very end, so an exception thrown while the text is
        ' being built leaves any existing file at FilePath unchanged.
        Dim sFlightData As New StringBuilder

        sFlightData.AppendLine("[flightplan]")
        sFlightData.AppendLine("") 'Blank line

        sFlightData.AppendLine("AppVersion=11.1.131946")
        sFlightData.AppendLine("FileVersion=1.0")
        sFlightData.AppendLine("")
        ' Title comes from the plan's Name after ScrubString. Description is the enum member name
        ' of Type, and a Route line follows only for IFR plans.
        sFlightData.AppendLine("Title=" & modP2ADataGlobal.ScrubString(Name))
        sFlightData.AppendLine("Description=" & System.Enum.GetName(GetType(FlightPlanType), Type))
        If Type = FlightPlanType.IFR Then sFlightData.AppendLine("Route=" & System.Enum.GetName(GetType(FPRouteType), RouteType))

        ' The labels are local copies, so the MSFS trimming below changes what is written but
        ' leaves the plan's own ICAO code properties unchanged.
        Dim DepAptLabel = DepartureAirportICAOCode
        Dim DestAptLabel = DestinationAirportICAOCode

        If isMSFS Then
            If DepAptLabel.StartsWith("K") Then
                ' For MSFS, a departure code for which StringContainsOneOf reports a match against
                ' this list loses its first character: "KLAX" becomes "LAX". Codes that do not
                ' start with "K", or that do not match, pass through unchanged.
                If modP2ADataGlobal.StringContainsOneOf(DepAptLabel, {"KBHM", "KHSV", "KMOB", "KANC", "KFAI", "KPHX", "KXNA", "KLAX", "KMYF", "KSAN"}.ToList()) Then DepAptLabel = DepAptLabel.Remove(0, 1)
            End If
            If DestAptLabel.StartsWith("K") Then
                ' The destination label gets the same treatment with the same list, so a trimmed
                ' code stays consistent between DestinationID, the last Type line and Origin_ICAO.
                If modP2ADataGlobal.StringContainsOneOf(DestAptLabel, {"KBHM", "KHSV", "KMOB", "KANC", "KFAI", "KPHX", "KXNA", "KLAX", "KMYF", "KSAN"}.ToList()) Then DestAptLabel = DestAptLabel.Remove(0, 1)
            End If
        End If

        sFlightData.AppendLine("CruisingAlt=" & CruiseAltitude.ToString)
        sFlightData.AppendLine("DepartureID=" & DepAptLabel)
        ' Each LLA value is latitude, longitude and elevation. The elevation is rounded by CInt,
        ' which rounds halves to even, and ".00" is appended: 123.6 ft gives "124.00" and 122.5 ft
        ' gives "122.00".
        sFlightData.AppendLine("DepartureLLA=" & Geo.DecLatToDeg(DepartureAirport.Position.Latitude.Value, True, True) & "," & Geo.DecLonToDeg(DepartureAirport.Position.Longitude.Value, True, True) & "," & CInt(DepartureAirport.ElevationFt) & ".00")

        sFlightData.AppendLine("DestinationID=" & DestAptLabel)
        sFlightData.AppendLine("DestinationLLA=" & Geo.DecLatToDeg(DestinationAirport.Position.Latitude.Value, True, True) & "," & Geo.DecLonToDeg(DestinationAirport.Position.Longitude.Value, True, True) & "," & CInt(DestinationAirport.ElevationFt) & ".00")
        If ActiveSIDPlan IsNot Nothing Then
            ' A SID plan's runway takes priority over the airport's active departure runway. "RWY"
            ' is removed and ",S" appended, so "RWY27L" becomes "27L,S". If neither is set, no
            ' DepartureRunway line is written.
            sFlightData.AppendLine("DepartureRunway=" & ActiveSIDPlan.RunwayName.Replace("RWY", "") & ",S")
        ElseIf DepartureAirport.ActiveDepartureRunway IsNot Nothing Then
            sFlightData.AppendLine("DepartureRunway=" & DepartureAirport.ActiveDepartureRunway.Name.Replace("RWY", "") & ",S")
        End If

        sFlightData.AppendLine("DepartureName=" & modP2ADataGlobal.ScrubString(DepartureAirport.Name))
        sFlightData.AppendLine("DestinationName=" & modP2ADataGlobal.ScrubString(DestinationAirport.Name))

        sFlightData.AppendLine("")

        sFlightData.AppendLine("[WindData]")

        sFlightData.AppendLine("")

        sFlightData.AppendLine("")

        ' The departure airport is written as the first waypoint entry, using the possibly trimmed
        ' label for both Type and Origin_ICAO and Origin_Type=2, the same shape as the destination
        ' entry at the end.
        sFlightData.AppendLine("Type=" & DepAptLabel)
        sFlightData.AppendLine("ICAO_ID=")
        sFlightData.AppendLine("LLA=" & Geo.DecLatToDeg(DepartureAirport.Position.Latitude.Value, True, True) & "," & Geo.DecLonToDeg(DepartureAirport.Position.Longitude.Value, True, True) & "," & CInt(DepartureAirport.ElevationFt) & ".00")

        sFlightData.AppendLine("WayPointName=")
        sFlightData.AppendLine("Origin_Country=" & DepartureAirport.CountryCode)
        sFlightData.AppendLine("Origin_ICAO=" & DepAptLabel)
        sFlightData.AppendLine("Origin_Name=")
        sFlightData.AppendLine("Origin_Type=2")


        ' If both flags are False, only ActiveRouteWpts is exported. If either flag is True, the
        ' Else branch exports the Route list instead. In both cases only entries with Include =
        ' True are written.
        If (modP2AGlobals.gExportSIDSTARWaypoints = False) AndAlso (modP2ADataGlobal.gExportSIDSTARAppr = False) Then 'Default (Current) Behaviour
            'Export only the Enroute Waypoints - Do not export SID, STAR or Approach Wpts
            For Each wpt In (From pwpt In ActiveRouteWpts Where pwpt.Include = True Select pwpt).ToList
                ' The ":AP" and "RWY" markers are also removed, so an identifier such as "RWY09"
                ' yields "Type=09".
                sFlightData.AppendLine("Type=" & wpt.Identifier.Replace("-StraightLeg", "").Replace(":AP", "").Replace("RWY", "")) 'The "-StraightLeg" label is removed from the input because it causes FSX to crash
                ' The listed generic waypoint types get an empty ICAO_ID line and Terminal_NDB
                ' maps to NDB. Every other type writes its enum member name, for example
                ' "ICAO_TYPE=VOR" or "ICAO_TYPE=Airport".
                If (wpt.Type = FPWaypointType.Named) OrElse (wpt.Type = FPWaypointType.UnNamed) OrElse (wpt.Type = FPWaypointType.Unknown) OrElse (wpt.Type = FPWaypointType.ArcAnchor) OrElse (wpt.Type = FPWaypointType.Waypoint) OrElse (wpt.Type = FPWaypointType.TERP_Leg) OrElse (wpt.Type = FPWaypointType.Terminal_Waypoint) Then
                    sFlightData.AppendLine("ICAO_ID=")
                ElseIf (wpt.Type = FPWaypointType.Terminal_NDB) Then
                    sFlightData.AppendLine("ICAO_TYPE=NDB")
                Else
                    sFlightData.AppendLine("ICAO_TYPE=" & System.Enum.GetName(GetType(FPWaypointType), wpt.Type))
                End If

                'Add Airport Elevations from the Airport Database
                If wpt.Type = FPWaypointType.Airport Then
                    ' Airport waypoints take their elevation from the GetAirport lookup when it
                    ' returns an airport and fall back to 0.00 otherwise. All other waypoint types
                    ' always get elevation 0.00.
                    Dim ThisAirport = FlightData.GetAirport(wpt.Identifier, False, True)
                    If ThisAirport IsNot Nothing Then
                        sFlightData.AppendLine("LLA=" & Geo.DecLatToDeg(wpt.Position.Latitude.Value, True, True) & "," & Geo.DecLonToDeg(wpt.Position.Longitude.Value, True, True) & "," & CInt(ThisAirport.ElevationFt) & ".00")
                    Else
                        sFlightData.AppendLine("LLA=" & Geo.DecLatToDeg(wpt.Position.Latitude.Value, True, True) & "," & Geo.DecLonToDeg(wpt.Position.Longitude.Value, True, True) & ",0.00")
                        'NOTE: When trying to add intermediate stops, the SB waypoints were assigned elevations of 0 feet in the exported .pln file. This causes a problem when importaing into FSX, so we need to capture for the possibility
                    End If
                Else
                    sFlightData.AppendLine("LLA=" & Geo.DecLatToDeg(wpt.Position.Latitude.Value, True, True) & "," & Geo.DecLonToDeg(wpt.Position.Longitude.Value, True, True) & ",0.00")
                End If

                'Do not write a "Via" line for SID or STAR Wpts
                If Not {FPWptOwnerType.SID, FPWptOwnerType.STAR, FPWptOwnerType.APPR}.Contains(wpt.OwnerType) Then
                    ' Only waypoints not owned by a SID, STAR or approach, and whose Via is
                    ' shorter than six characters, get a VIA line: "J60" gives "VIA=PTW-J60", and
                    ' an empty Via gives "VIA=PTW-".
                    If wpt.Via.Length < 6 Then
                        sFlightData.AppendLine("VIA=PTW-" & wpt.Via) 'Via=PTW-@AirwayLabel
                    End If
                End If

                Dim wptLabel = wpt.Identifier.Replace("-StraightLeg", "").Replace("RWY", "").Replace(":AP", "").Trim
                ' Labels are cut to ten characters only when not exporting for MSFS:
                ' "ABCDEFGHIJKL" becomes "ABCDEFGHIJ".
                If Not isMSFS AndAlso wptLabel.Length > 10 Then wptLabel = wptLabel.Substring(0, 10)
                sFlightData.AppendLine("WayPointName=")
                sFlightData.AppendLine("Origin_Country=" & wpt.CountryCode)
                sFlightData.AppendLine("Origin_ICAO=" & wptLabel)
                sFlightData.AppendLine("Origin_Name=")
                sFlightData.AppendLine("Origin_Type=2")

            Next

        Else
            'Export both the SID/STAR/APPR Wpts and the Enroute Wpts to create a more complete Flight Plan for sims like MSFS and X-Plane 11

            For Each wpt In (From pwpt In Route Where pwpt.Include = True Select pwpt).ToList

                ' Each waypoint is wrapped separately, so a failure skips to the next waypoint.
                ' Any lines already appended for the failing waypoint stay in the output.
                Try

                    If Not String.IsNullOrEmpty(wpt.Identifier) Then
                        ' Unknown, VFRPatternPoint, TOD and ArcSegment entries are left out
                        ' completely, as are entries with an empty identifier. No partial block is
                        ' written for them.
                        If Not {FPWaypointType.Unknown, FPWaypointType.VFRPatternPoint, FPWaypointType.TOD, FPWaypointType.ArcSegment}.Contains(wpt.Type) Then
                            sFlightData.AppendLine("Type=" & wpt.Identifier.Replace("-StraightLeg", "").Replace(":AP", "").Replace("RWY", "")) 'The "-StraightLeg" label is removed from the input because it causes FSX to crash
                            ' Unlike the default branch, this branch maps UserDefined to USR, VOR
                            ' and plain NDB explicitly, and gives runways an empty ICAO_ID.
                            If ({FPWaypointType.Named, FPWaypointType.UnNamed, FPWaypointType.Unknown, FPWaypointType.Waypoint, FPWaypointType.ArcAnchor, FPWaypointType.Terminal_Waypoint, FPWaypointType.TERP_Leg}.Contains(wpt.Type)) Then
                                sFlightData.AppendLine("ICAO_ID=")
                            ElseIf wpt.Type = FPWaypointType.UserDefined Then
                                sFlightData.AppendLine("ICAO_TYPE=USR")
                            ElseIf wpt.Type = FPWaypointType.VOR Then
                                sFlightData.AppendLine("ICAO_TYPE=VOR")
                            ElseIf (wpt.Type = FPWaypointType.Terminal_NDB) OrElse (wpt.Type = FPWaypointType.NDB) Then
                                sFlightData.AppendLine("ICAO_TYPE=NDB")
                            ElseIf wpt.Type = FPWaypointType.Runway Then
                                sFlightData.AppendLine("ICAO_ID=")
                            Else
                                sFlightData.AppendLine("ICAO_TYPE=" & System.Enum.GetName(GetType(FPWaypointType), wpt.Type))
                            End If

                            'Add Airport Elevations from the Airport Database
                            If wpt.Type = FPWaypointType.Airport Then
                                Dim ThisAirport As Airport = FlightData.GetAirport(wpt.Identifier, False, True)
                                If ThisAirport IsNot Nothing Then
                                    sFlightData.AppendLine("LLA=" & Geo.DecLatToDeg(wpt.Position.Latitude.Value, True, True) & "," & Geo.DecLonToDeg(wpt.Position.Longitude.Value, True, True) & "," & CInt(ThisAirport.ElevationFt) & ".00")
                                Else
                                    sFlightData.AppendLine("LLA=" & Geo.DecLatToDeg(wpt.Position.Latitude.Value, True, True) & "," & Geo.DecLonToDeg(wpt.Position.Longitude.Value, True, True) & ",0.00")
                                    'NOTE: When trying to add intermediate stops, the SB waypoints were assigned elevations of 0 feet in the exported .pln file. This causes a problem when importaing into FSX, so we need to capture for the possibility
                                End If
                            Else
                                sFlightData.AppendLine("LLA=" & Geo.DecLatToDeg(wpt.Position.Latitude.Value, True, True) & "," & Geo.DecLonToDeg(wpt.Position.Longitude.Value, True, True) & ",0.00")
                            End If

                            If Not String.IsNullOrEmpty(wpt.Via) Then
                                ' Via values in this list mark direct or placeholder legs, so they
                                ' produce no VIA line. Any other non-empty Via is reduced to an
                                ' airway name.
                                If Not {"", "VIA_Streamline:", "VIA_Airway:", "STAR_DCT:", "VIA_FAA:", "CDA_VIA:", "PTW_VIA:", "DIR", "DCT-VIA", "DCT", "VIA_Direct", "DCT_VIA", "DIR_VIA", "RVEC_VIA"}.Contains(wpt.Via) Then
                                    ' For example, "A1 & B2:X" becomes "A1&B2:X" once spaces are
                                    ' removed. The part after the last "&" gives "B2:X", and
                                    ' cutting at the last ":" gives "B2", which is written as
                                    ' "VIA=PTW-B2".
                                    Dim ViaString As String = wpt.Via.Replace("DIR-VIA", "").Replace(" ", "").Trim
                                    If ViaString.Contains("&") Then ViaString = ViaString.Substring(ViaString.LastIndexOf("&") + 1).Trim
                                    If ViaString.Contains(":") Then ViaString = ViaString.Substring(0, ViaString.LastIndexOf(":")).Trim
                                    sFlightData.AppendLine("VIA=PTW-" & ViaString)
                                End If
                            End If

                            ' User-defined waypoints skip the name, country and ICAO lines, but
                            ' they still receive the Origin_Type line below.
                            If (wpt.Type <> FPWaypointType.UserDefined) Then
                                Dim wptLabel As String = wpt.Identifier.Replace("-StraightLeg", "").Replace("RWY", "").Replace(":AP", "").Trim
                                If Not isMSFS AndAlso wptLabel.Length > 10 Then wptLabel = wptLabel.Substring(0, 10)
                                sFlightData.AppendLine("WayPointName=")
                                Dim countryCode As String
                                If Not String.IsNullOrEmpty(wpt.Via) Then
                                    ' The country is chosen by origin. SID waypoints and Via
                                    ' values containing "DIR-VIA" use the departure country. STAR
                                    ' and approach waypoints, and Via values matching the listed
                                    ' prefixes, use the destination country. Everything else uses
                                    ' the waypoint's own CountryCode.
                                    If wpt.OwnerType = FPWptOwnerType.SID OrElse wpt.Via.Contains("DIR-VIA") Then
                                        countryCode = DepartureAirport.CountryCode
                                        sFlightData.AppendLine("Origin_Country=" & countryCode)
                                    ElseIf wpt.OwnerType = FPWptOwnerType.STAR OrElse wpt.OwnerType = FPWptOwnerType.APPR OrElse modP2ADataGlobal.StringContainsOneOf(wpt.Via, {"PTW-", "VIA_Streamline:", "STAR_TDCT:", "VIA_Airway:", "STAR_DCT:", "VIA_FAA:", "CDA_VIA:", "PTW_VIA:"}.ToList) Then
                                        countryCode = DestinationAirport.CountryCode
                                        sFlightData.AppendLine("Origin_Country=" & countryCode)
                                    Else
                                        sFlightData.AppendLine("Origin_Country=" & wpt.CountryCode)
                                    End If

                                ElseIf wpt.OwnerType = FPWptOwnerType.SID Then
                                    countryCode = DepartureAirport.CountryCode
                                    sFlightData.AppendLine("Origin_Country=" & countryCode)
                                ElseIf wpt.OwnerType = FPWptOwnerType.STAR OrElse wpt.OwnerType = FPWptOwnerType.APPR Then
                                    countryCode = DestinationAirport.CountryCode
                                    sFlightData.AppendLine("Origin_Country=" & countryCode)
                                Else
                                    sFlightData.AppendLine("Origin_Country=" & wpt.CountryCode)
                                End If

                                sFlightData.AppendLine("Origin_ICAO=" & wptLabel)
                                sFlightData.AppendLine("Origin_Name=")
                            End If
                            ' Waypoints written by this branch carry Origin_Type=0, while the
                            ' default branch and the two airport entries write 2.
                            sFlightData.AppendLine("Origin_Type=0")
                        End If
                    End If
                Catch ex As Exception
                    ' Failures are only traced, with the full exception text. The export carries
                    ' on and the caller is not told.
                    Trace.WriteLine("Error during WBF export")
                    Trace.WriteLine(ex.ToString)
                    Continue For
                End Try
            Next

        End If

        ' Like route waypoints, the destination's Type line carries no "-StraightLeg" suffix. Its
        ' Origin_ICAO uses the plain label.
        sFlightData.AppendLine("Type=" & DestAptLabel)
        sFlightData.AppendLine("ICAO_ID=")
        ' The destination closes the waypoint sequence, with its elevation rounded the same way as
        ' DepartureLLA.
        sFlightData.AppendLine("LLA=" & Geo.DecLatToDeg(DestinationAirport.Position.Latitude.Value, True, True) & "," & Geo.DecLonToDeg(DestinationAirport.Position.Longitude.Value, True, True) & "," & CInt(DestinationAirport.ElevationFt) & ".00")
        sFlightData.AppendLine("WayPointName=")
        sFlightData.AppendLine("Origin_Country=" & DestinationAirport.CountryCode)
        sFlightData.AppendLine("Origin_ICAO=" & DestAptLabel)
        sFlightData.AppendLine("Origin_Name=")
        sFlightData.AppendLine("Origin_Type=2")

        ' The [GPS] section sets ActiveWaypointIndex to 1 regardless of how many waypoints were
        ' written.
        sFlightData.AppendLine("[GPS]")
        sFlightData.AppendLine("ActiveWaypointIndex=1")

        ' Passing False overwrites rather than appends. The text is encoded as Windows-1252, so
        ' characters outside that code page cannot be stored as they are.
        Using sw As New StreamWriter(FilePath, False, System.Text.Encoding.GetEncoding("windows-1252"))
            sw.Write(sFlightData.ToString)
            sw.Close()
        End Using
        ' Only the bare file name, without its directory, goes into the published message.
        PublishPhrase(Path.GetFileName(FilePath) & " has been saved to the Simulator's .pln directory", Color.Aqua)

    End Sub

End Class
