' Builds a flight plan in the AceXML format that MSFS reads and writes it to a file. The whole
' document is built in one StringBuilder in a fixed order: header fields, the departure airport as
' the first ATCWaypoint, then the route or procedure waypoints, then the destination airport as
' the last ATCWaypoint. Only then is the file written and a message published. The method reads
' plan state (DepartureAirport, DestinationAirport, ActiveRouteWpts, Route and the active SID,
' STAR and approach plans) and two global export flags. Those two flags decide which waypoint
' source and which formatting rules are used.
Imports System.IO
Imports System.Text

Partial Public Class FltPlan


    ''' <summary>
    ''' Overwrites FilePath with the exported plan. The departure and destination airports must be
    ''' set, and the departure airport must have an ActiveDepartureRunway. Otherwise the runway and
    ''' position lines throw before any file is opened.
    ''' </summary>
    Public Sub ExportToMSFSFile(FilePath As String)

        ' Everything is built in memory first, so an exception anywhere before the StreamWriter is
        ' opened leaves any existing file at FilePath untouched.
        Dim strb As New StringBuilder

        strb.AppendLine("<?xml version=""1.0"" encoding=""utf-8""?>")
        strb.AppendLine("<SimBase.Document Type=""AceXML"" version=""1,000000"">")
        strb.AppendLine("    <Descr>AceXML Document</Descr>")
        strb.AppendLine("    <FlightPlan.FlightPlan>")
        ' Free-text names pass through ScrubString, while identifiers further down are inserted
        ' into the XML as they are.
        strb.AppendLine("    <Title Type=""string"">" & ScrubString(Name) & "</Title>")
        ' Enum.GetName writes the member name of the plan type, so renaming a FlightPlanType
        ' member changes the exported text.
        strb.AppendLine("    <FPType Type=""string"">" & [Enum].GetName(GetType(FlightPlanType), Type) & "</FPType>")
        ' RouteType is only meaningful for IFR plans, so VFR plans omit the element entirely.
        If Type = FlightPlanType.IFR Then
            strb.AppendLine("    <RouteType Type=""string"">" & [Enum].GetName(GetType(FPRouteType), RouteType) & "</RouteType>")
        End If

        Dim departureAPt As String = DepartureAirport.ICAO_Code
        Dim destinationApt As String = DestinationAirport.ICAO_Code

        ' A "K" code is shortened only when StringContainsOneOf also matches one of "K0" to "K9".
        ' A code such as "K1B1" therefore becomes "1B1". The same rule is repeated for the
        ' destination, route airports and procedure airports, so that each ATCWaypoint id and its
        ' ICAOIdent stay identical.
        If departureAPt.StartsWith("K") Then
            If StringContainsOneOf(departureAPt, {"K0", "K1", "K2", "K3", "K4", "K5", "K6", "K7", "K8", "K9"}.ToList) Then
                departureAPt = departureAPt.Remove(0, 1)
            End If
        End If

        If destinationApt.StartsWith("K") Then
            If StringContainsOneOf(destinationApt, {"K0", "K1", "K2", "K3", "K4", "K5", "K6", "K7", "K8", "K9"}.ToList) Then
                destinationApt = destinationApt.Remove(0, 1)
            End If
        End If

        ' Cruise altitude is written with the default ToString of CruiseAltitude.
        strb.AppendLine("<CruisingAlt Type=""int"">" & CruiseAltitude.ToString & "</CruisingAlt>")
        strb.AppendLine("    <DepartureID Type=""string"">" & departureAPt & "</DepartureID>")
        ' Each LLA value is latitude, longitude and elevation joined by commas. CInt rounds the
        ' elevation half to even, so 12.5 ft becomes 12 and 13.5 ft becomes 14.
        strb.AppendLine("    <DepartureLLA Type=""string"">" & Geo.DecLatToDeg(DepartureAirport.Position.Latitude, True, True) & "," & Geo.DecLonToDeg(DepartureAirport.Position.Longitude, True, True) & "," & CInt(DepartureAirport.ElevationFt) & "</DepartureLLA>")
        strb.AppendLine("    <DestinationID Type=""string"">" & destinationApt & "</DestinationID>")
        strb.AppendLine("    <DestinationLLA Type=""string"">" & Geo.DecLatToDeg(DestinationAirport.Position.Latitude, True, True) & "," & Geo.DecLonToDeg(DestinationAirport.Position.Longitude, True, True) & "," & CInt(DestinationAirport.ElevationFt) & "</DestinationLLA>")


        strb.AppendLine("    <DepartureName Type=""string"">" & ScrubString(DepartureAirport.Name) & "</DepartureName>")
        strb.AppendLine("    <DestinationName Type=""string"">" & ScrubString(DestinationAirport.Name) & "</DestinationName>")


        ' The app version values are fixed literals and are not derived from anything in the plan.
        strb.AppendLine("    <AppVersion>")
        strb.AppendLine("        <AppVersionMajor Type=""int"">13</AppVersionMajor>")
        strb.AppendLine("        <AppVersionBuild Type=""int"">154359</AppVersionBuild>")
        strb.AppendLine("    </AppVersion>")


        ' The departure airport is always the first waypoint, whichever branch below supplies the
        ' middle of the route.
        strb.AppendLine("    <ATCWaypoint id=""" & departureAPt & """>")
        strb.AppendLine("        <ATCWaypointType Type=""string"">Airport</ATCWaypointType>")
        strb.AppendLine("        <WorldPosition Type=""string"">" & Geo.DecLatToDeg(DepartureAirport.Position.Latitude, True, True) & "," & Geo.DecLonToDeg(DepartureAirport.Position.Longitude, True, True) & "," & CInt(DepartureAirport.ElevationFt) & "</WorldPosition>")
        ' The runway goes into the ICAO element with leading zeros removed, so runway "09" is
        ' written as "9". The L/C/R designator follows only when one exists.
        strb.AppendLine("        <ICAO Type=""wstring"">" & DepartureAirport.ActiveDepartureRunway.RwyNumber.TrimStart("0"c) & "</ICAO>")
        If Not String.IsNullOrEmpty(DepartureAirport.ActiveDepartureRunway.RwyDesignator) Then

            strb.AppendLine("            <MSFSCenterIdent Type=""wstring"">" & DepartureAirport.ActiveDepartureRunway.RwyDesignator & "</MSFSCenterIdent>")

        End If

        strb.AppendLine("        <ICAO>")
        strb.AppendLine("            <ICAOIdent Type=""string"">" & departureAPt & "</ICAOIdent>")
        strb.AppendLine("        </ICAO>")

        strb.AppendLine("    </ATCWaypoint>")

        ' With both SID/STAR export flags off, the plain active route is exported. Otherwise the
        ' full Route, including procedure legs, goes through the procedure rules in the Else
        ' branch.
        If Not gExportSIDSTARWaypoints AndAlso Not gExportSIDSTARAppr Then

            ' IsExportableRouteWpt selects the waypoints, and ToExportRouteWpt converts each one
            ' before formatting.
            Dim routeWpts As List(Of FPWpt) = ActiveRouteWpts.Where(AddressOf IsExportableRouteWpt).Select(AddressOf ToExportRouteWpt).ToList

            For Each fpw As FPWpt In routeWpts

                ' Marker characters are stripped from the identifier, so "*ABC@ " becomes "ABC".
                ' This cleaned name is used for both the id attribute and ICAOIdent.
                Dim fwpName As String = fpw.Identifier.Replace("*", "").Replace("@", "").Trim
                If fpw.Type = FPWaypointType.Airport AndAlso fwpName.StartsWith("K") AndAlso StringContainsOneOf(fwpName, {"K0", "K1", "K2", "K3", "K4", "K5", "K6", "K7", "K8", "K9"}.ToList) Then
                    fwpName = fwpName.Remove(0, 1)
                End If
                strb.AppendLine("    <ATCWaypoint id=""" & fwpName & """>")

                ' Generic fix types are all reported as Intersection and terminal NDBs as NDB. Any
                ' other type is written by its enum name, for example Airport or VOR.
                If {FPWaypointType.Named, FPWaypointType.UnNamed, FPWaypointType.Unknown, FPWaypointType.ArcAnchor, FPWaypointType.Waypoint, FPWaypointType.TERP_Leg, FPWaypointType.Terminal_Waypoint}.Contains(fpw.Type) Then


                    strb.AppendLine("        <ATCWaypointType Type=""string"">Intersection</ATCWaypointType>")

                ElseIf fpw.Type = FPWaypointType.Terminal_NDB Then

                    strb.AppendLine("        <ATCWaypointType Type=""string"">NDB</ATCWaypointType>")

                Else

                    strb.AppendLine("        <ATCWaypointType Type=""string"">" & [Enum].GetName(GetType(FPWaypointType), fpw.Type) & "</ATCWaypointType>")


                End If


                ' Airport waypoints take their elevation from the airport lookup. If the lookup
                ' returns Nothing, they fall back to the waypoint's TargetAltitude like every
                ' other type.
                If fpw.Type = FPWaypointType.Airport Then

                    Dim apt As Airport = FlightData.GetAirport(fpw.Identifier, False, True)

                    If apt IsNot Nothing Then
                        strb.AppendLine("        <WorldPosition Type=""string"">" & Geo.DecLatToDeg(fpw.Position.Latitude, True, True) & "," & Geo.DecLonToDeg(fpw.Position.Longitude, True, True) & "," & CInt(apt.ElevationFt) & "</WorldPosition>")
                    Else
                        strb.AppendLine("        <WorldPosition Type=""string"">" & Geo.DecLatToDeg(fpw.Position.Latitude, True, True) & "," & Geo.DecLonToDeg(fpw.Position.Longitude, True, True) & "," & fpw.TargetAltitude & "</WorldPosition>")

                    End If

                Else
                    strb.AppendLine("        <WorldPosition Type=""string"">" & Geo.DecLatToDeg(fpw.Position.Latitude, True, True) & "," & Geo.DecLonToDeg(fpw.Position.Longitude, True, True) & "," & fpw.TargetAltitude & "</WorldPosition>")

                End If

                ' A Via value is written as the waypoint's Name only when it is not one of the
                ' generic routing keywords and is under 6 characters. "J60" is written, while
                ' "DIRECT" and any 6-character value are not. Contains here is an exact,
                ' case-sensitive match on the whole string.
                If Not String.IsNullOrEmpty(fpw.Via) Then

                    If Not {"DIRECT", "SID", "STAR", "APPR", "ILS", "LOC", "RNAV", "VOR", "NDB", "GPS", "DCT", "VECTORS", "RADAR", "TRANS", "SIDTRANS", "STARTRANS", "APPRTRANS"}.Contains(fpw.Via) Then


                        If fpw.Via.Length < 6 Then

                            strb.AppendLine("        <Name type=""wstring"">" & fpw.Via & "</Name>")

                        End If

                    End If

                End If

                ' Route waypoints get an ICAO block with only the ident, with no region.
                strb.AppendLine("        <ICAO>")
                strb.AppendLine("            <ICAOIdent Type=""string"">" & fwpName & "</ICAOIdent>")
                strb.AppendLine("        </ICAO>")
                strb.AppendLine("    </ATCWaypoint>")

            Next

        Else

            ' IsExportableProcedureWpt filters Route, and ToExportProcedureWpt converts each entry
            ' before it is formatted.
            Dim procedureWpts As List(Of FPWpt) = Route.Where(AddressOf IsExportableProcedureWpt).Select(AddressOf ToExportProcedureWpt).ToList

            For Each wpt As FPWpt In procedureWpts

                ' The builder length is remembered before each waypoint so that a failure part way
                ' through can roll the output back to this point.
                Dim wptStart As Integer = strb.Length
                Try

                    ' Waypoints with no identifier are skipped, as are unknown, pattern,
                    ' top-of-descent and arc-segment points. Nothing is emitted for them.
                    If Not String.IsNullOrEmpty(wpt.Identifier) Then

                        If Not {FPWaypointType.Unknown, FPWaypointType.VFRPatternPoint, FPWaypointType.TOD, FPWaypointType.ArcSegment}.Contains(wpt.Type) Then

                            Dim wptName As String = wpt.Identifier.Replace("*", "").Replace("@", "").Trim
                            If wpt.Type = FPWaypointType.Airport AndAlso wptName.StartsWith("K") AndAlso StringContainsOneOf(wptName, {"K0", "K1", "K2", "K3", "K4", "K5", "K6", "K7", "K8", "K9"}.ToList) Then
                                wptName = wptName.Remove(0, 1)
                            End If
                            strb.AppendLine("    <ATCWaypoint id=""" & wptName & """>")

                            If {FPWaypointType.Named, FPWaypointType.UnNamed, FPWaypointType.Unknown, FPWaypointType.Waypoint, FPWaypointType.ArcAnchor, FPWaypointType.Terminal_Waypoint}.Contains(wpt.Type) Then

                                strb.AppendLine("        <ATCWaypointType Type=""string"">Intersection</ATCWaypointType>")

                            ElseIf wpt.Type = FPWaypointType.TERP_Leg Then

                                ' For TERP legs, Tag must hold a TERP_Leg; otherwise CType throws
                                ' and the Catch drops the waypoint. The type comes from the leg's
                                ' NavFix: VOR and NDB are kept, and anything else is Intersection.
                                ' A leg without a NavFix_Id is Intersection. When NavFix_Id is set
                                ' but NavFix is Nothing, no ATCWaypointType line is written.
                                Dim tLeg As TERP_Leg = CType(wpt.Tag, TERP_Leg)

                                If tLeg.NavFix_Id.HasValue Then

                                    Dim fix As NavFix = tLeg.NavFix

                                    If fix IsNot Nothing Then

                                        If fix.Type = NavFixType.VOR Then
                                            strb.AppendLine("        <ATCWaypointType Type=""string"">VOR</ATCWaypointType>")
                                        ElseIf fix.Type = NavFixType.NDB Then
                                            strb.AppendLine("        <ATCWaypointType Type=""string"">NDB</ATCWaypointType>")
                                        Else
                                            strb.AppendLine("        <ATCWaypointType Type=""string"">Intersection</ATCWaypointType>")
                                        End If

                                    End If

                                Else
                                    strb.AppendLine("        <ATCWaypointType Type=""string"">Intersection</ATCWaypointType>")
                                End If

                            ElseIf wpt.Type = FPWaypointType.UserDefined Then

                                strb.AppendLine("        <ATCWaypointType Type=""string"">User</ATCWaypointType>")

                            ElseIf wpt.Type = FPWaypointType.VOR Then

                                strb.AppendLine("        <ATCWaypointType Type=""string"">VOR</ATCWaypointType>")

                            ElseIf wpt.Type = FPWaypointType.Terminal_NDB OrElse wpt.Type = FPWaypointType.NDB Then

                                strb.AppendLine("        <ATCWaypointType Type=""string"">NDB</ATCWaypointType>")

                            ElseIf wpt.Type = FPWaypointType.Runway Then

                                ' Runway waypoints are reported to MSFS as Airport.
                                strb.AppendLine("        <ATCWaypointType Type=""string"">Airport</ATCWaypointType>")

                            Else

                                strb.AppendLine("        <ATCWaypointType Type=""string"">" & [Enum].GetName(GetType(FPWaypointType), wpt.Type) & "</ATCWaypointType>")

                            End If

                            If wpt.Type = FPWaypointType.Airport Then

                                Dim wptApt As Airport = FlightData.GetAirport(wpt.Identifier, False, True)

                                If wptApt IsNot Nothing Then
                                    strb.AppendLine("        <WorldPosition Type=""string"">" & Geo.DecLatToDeg(wpt.Position.Latitude, True, True) & "," & Geo.DecLonToDeg(wpt.Position.Longitude, True, True) & "," & CInt(wptApt.ElevationFt) & "</WorldPosition>")
                                Else
                                    strb.AppendLine("        <WorldPosition Type=""string"">" & Geo.DecLatToDeg(wpt.Position.Latitude, True, True) & "," & Geo.DecLonToDeg(wpt.Position.Longitude, True, True) & "," & wpt.TargetAltitude & "</WorldPosition>")
                                End If

                            Else
                                strb.AppendLine("        <WorldPosition Type=""string"">" & Geo.DecLatToDeg(wpt.Position.Latitude, True, True) & "," & Geo.DecLonToDeg(wpt.Position.Longitude, True, True) & "," & wpt.TargetAltitude & "</WorldPosition>")
                            End If

                            If Not String.IsNullOrEmpty(wpt.Via) Then

                                ' SID names are cut out of Via in three steps. "SID" is removed,
                                ' the text after the last "*" is kept, and the text is cut at the
                                ' last "K". For example, "SID*DEP2" gives "DEP2". When there is no
                                ' "*", LastIndexOf returns -1, so the +1 keeps the whole string.
                                If wpt.Via.Contains("SID") Then

                                    Dim sidName As String = wpt.Via.Replace("SID", "").Trim
                                    sidName = sidName.Substring(sidName.LastIndexOf("*") + 1).Trim
                                    If sidName.Contains("K") Then
                                        sidName = sidName.Substring(0, sidName.LastIndexOf("K"))
                                    End If

                                    strb.AppendLine("        <DepartureFP Type=""string"">" & sidName & "</DepartureFP>")
                                    ' The runway for a SID waypoint comes from ActiveSIDPlan, not
                                    ' from the waypoint itself. An ActiveSIDPlan of Nothing
                                    ' therefore throws, and this waypoint is dropped.
                                    strb.AppendLine("        <ICAO Type=""wstring"">" & ActiveSIDPlan.RwyNumber.TrimStart("0"c) & "</ICAO>")
                                    If Not String.IsNullOrEmpty(ActiveSIDPlan.RwyDesignator) Then
                                        strb.AppendLine("            <MSFSCenterIdent Type=""wstring"">" & ActiveSIDPlan.RwyDesignator & "</MSFSCenterIdent>")
                                    End If

                                ElseIf wpt.Via.Contains("STAR") Then

                                    ' STAR names use the same extraction as SID names, and the
                                    ' runway comes from ActiveSTARPlan.
                                    Dim starName As String = wpt.Via.Replace("STAR", "").Trim
                                    starName = starName.Substring(starName.LastIndexOf("*") + 1).Trim
                                    If starName.Contains("K") Then
                                        starName = starName.Substring(0, starName.LastIndexOf("K"))
                                    End If

                                    strb.AppendLine("        <ArrivalFP Type=""string"">" & starName & "</ArrivalFP>")
                                    strb.AppendLine("        <ICAO Type=""wstring"">" & ActiveSTARPlan.RwyNumber.TrimStart("0"c) & "</ICAO>")
                                    If Not String.IsNullOrEmpty(ActiveSTARPlan.RwyDesignator) Then
                                        strb.AppendLine("            <MSFSCenterIdent Type=""wstring"">" & ActiveSTARPlan.RwyDesignator & "</MSFSCenterIdent>")
                                    End If

                                ElseIf Not String.IsNullOrEmpty(wpt.Via) Then

                                    ' Via values that are not SID or STAR follow the same Name
                                    ' rule as the route branch: no generic keywords and fewer than
                                    ' 6 characters.
                                    If Not {"DIRECT", "SID", "STAR", "APPR", "ILS", "LOC", "RNAV", "VOR", "NDB", "GPS", "DCT", "VECTORS", "RADAR", "TRANS", "SIDTRANS", "STARTRANS", "APPRTRANS"}.Contains(wpt.Via) Then

                                        If wpt.Via.Length < 6 Then
                                            strb.AppendLine("        <Name type=""wstring"">" & wpt.Via & "</Name>")
                                        End If

                                    End If

                                End If

                            End If

                            ' User-defined waypoints get no ICAO block, so MSFS sees only their
                            ' id, type and position.
                            If wpt.Type <> FPWaypointType.UserDefined Then

                                strb.AppendLine("        <ICAO>")

                                Dim regionCode As String = ""

                                ' The region is chosen in order. SID ownership or a SID Via gives
                                ' the departure country. STAR or approach ownership, or an
                                ' approach-like keyword in Via, gives the destination country.
                                ' Anything else uses the waypoint's own CountryCode. Because SID
                                ' is tested first, a Via such as "SIDTRANS" takes the departure
                                ' region.
                                If Not String.IsNullOrEmpty(wpt.Via) Then

                                    If wpt.OwnerType = FPWptOwnerType.SID OrElse wpt.Via.Contains("SID") Then
                                        regionCode = DepartureAirport.CountryCode
                                        strb.AppendLine("            <ICAORegion Type=""string"">" & regionCode & "</ICAORegion>")
                                    ElseIf wpt.OwnerType = FPWptOwnerType.STAR OrElse wpt.OwnerType = FPWptOwnerType.APPR OrElse StringContainsOneOf(wpt.Via, {"STAR", "APPR", "ILS", "LOC", "RNAV", "VOR", "NDB", "GPS"}.ToList) Then
                                        regionCode = DestinationAirport.CountryCode
                                        strb.AppendLine("            <ICAORegion Type=""string"">" & regionCode & "</ICAORegion>")
                                    Else
                                        strb.AppendLine("            <ICAORegion Type=""string"">" & wpt.CountryCode & "</ICAORegion>")
                                    End If

                                ElseIf wpt.OwnerType = FPWptOwnerType.SID Then
                                    regionCode = DepartureAirport.CountryCode
                                    strb.AppendLine("            <ICAORegion Type=""string"">" & regionCode & "</ICAORegion>")
                                ElseIf wpt.OwnerType = FPWptOwnerType.STAR OrElse wpt.OwnerType = FPWptOwnerType.APPR Then
                                    regionCode = DestinationAirport.CountryCode
                                    strb.AppendLine("            <ICAORegion Type=""string"">" & regionCode & "</ICAORegion>")
                                Else
                                    strb.AppendLine("            <ICAORegion Type=""string"">" & wpt.CountryCode & "</ICAORegion>")
                                End If

                                strb.AppendLine("            <ICAOIdent Type=""string"">" & wptName & "</ICAOIdent>")
                                strb.AppendLine("        </ICAO>")

                            End If

                            strb.AppendLine("    </ATCWaypoint>")

                        End If

                    End If

                Catch ex As Exception
                    ' Truncating the builder discards every line appended for the failed waypoint,
                    ' so no half-written ATCWaypoint remains. The error goes to Trace, and the
                    ' loop continues with the next waypoint.
                    strb.Length = wptStart
                    Trace.WriteLine("Error exporting waypoint to MSFS flight plan")
                    Trace.WriteLine(ex.ToString)
                End Try

            Next

        End If

        ' The destination airport always closes the waypoint list and uses the shortened
        ' destination code from the header.
        strb.AppendLine("    <ATCWaypoint id=""" & destinationApt & """>")
        strb.AppendLine("        <ATCWaypointType Type=""string"">Airport</ATCWaypointType>")
        strb.AppendLine("        <WorldPosition Type=""string"">" & Geo.DecLatToDeg(DestinationAirport.Position.Latitude, True, True) & "," & Geo.DecLonToDeg(DestinationAirport.Position.Longitude, True, True) & "," & CInt(DestinationAirport.ElevationFt) & "</WorldPosition>")

        ' VFR plans end the destination waypoint with just its position and ident. IFR plans add
        ' approach or runway details.
        If Type = FlightPlanType.IFR Then

            ' An active approach supplies the suffix (when present), the trimmed approach type
            ' name and its runway, with the same zero-trimming as the departure runway.
            If ActiveApproachPlan IsNot Nothing Then

                If Not String.IsNullOrEmpty(ActiveApproachPlan.Suffix) Then

                    strb.AppendLine("        <SuffixFP Type=""string"">" & ActiveApproachPlan.Suffix & "</SuffixFP>")

                End If

                strb.AppendLine("        <ApproachTypeFP Type=""string"">" & ActiveApproachPlan.ApproachTypeName.Trim & "</ApproachTypeFP>")

                strb.AppendLine("        <ICAO Type=""wstring"">" & ActiveApproachPlan.Runway.RwyNumber.TrimStart("0"c) & "</ICAO>")
                If Not String.IsNullOrEmpty(ActiveApproachPlan.Runway.RwyDesignator) Then
                    strb.AppendLine("            <MSFSCenterIdent Type=""wstring"">" & ActiveApproachPlan.Runway.RwyDesignator & "</MSFSCenterIdent>")
                End If


            Else

                ' Without an approach, the destination's active arrival runway is used if one is
                ' set; otherwise no runway is written.
                If DestinationAirport.ActiveArrivalRunway IsNot Nothing Then
                    strb.AppendLine("        <ICAO Type=""wstring"">" & DestinationAirport.ActiveArrivalRunway.RwyNumber.TrimStart("0"c) & "</ICAO>")
                    If Not String.IsNullOrEmpty(DestinationAirport.ActiveArrivalRunway.RwyDesignator) Then
                        strb.AppendLine("            <MSFSCenterIdent Type=""wstring"">" & DestinationAirport.ActiveArrivalRunway.RwyDesignator & "</MSFSCenterIdent>")
                    End If

                End If

            End If

        End If

        strb.AppendLine("        <ICAO>")
        strb.AppendLine("            <ICAOIdent Type=""string"">" & destinationApt & "</ICAOIdent>")
        strb.AppendLine("        </ICAO>")
        strb.AppendLine("    </ATCWaypoint>")


        strb.AppendLine("    </FlightPlan.FlightPlan>")
        strb.AppendLine("</SimBase.Document>")


        ' The file is overwritten, not appended to, and the text is encoded as ISO-8859-1.
        Using flightPlanStream As New StreamWriter(FilePath, False, System.Text.Encoding.GetEncoding("ISO-8859-1"))

            flightPlanStream.Write(strb.ToString)

            flightPlanStream.Close()

        End Using

        ' The message shows only the file name, not the full path.
        PublishPhrase("Flight plan " & Path.GetFileName(FilePath) & " exported", Color.Aqua)


    End Sub


End Class
