' Reads a flight plan saved as an XML .PLN file and loads it into this flight plan: cruise
' altitude, name, IFR or VFR type, departure and destination airports, optional SID, STAR and
' approach procedures, and the en-route waypoints. Each header value is read in its own Try block,
' so a missing tag only writes a trace line and leaves that field as it was. The ATCWaypoint
' elements are used three times: for procedure lookup against the airports loaded just before, for
' filtering, and for conversion of each remaining node into an FPWpt appended to ActiveRouteWpts.
' The procedure lookups need DepartureAirport and DestinationAirport set first, and
' BuildFPRoute(True) runs only after every waypoint has been added.
Imports P2A2021
Imports System.Xml
Imports System.IO
Imports P2A2021.Geo

Partial Public Class FltPlan

    ''' <summary>
    ''' Returns without any effect when the file does not exist or its name does not end in PLN.
    ''' Only an XML load failure is shown to the user; every other failure goes to Trace only. This
    ''' method only appends to ActiveRouteWpts and clears nothing itself.
    ''' </summary>
    Sub ImportFromMSFSFile(filePath As String)
        If File.Exists(filePath) Then
            ' The last three characters are uppercased and compared, so "route.pln" gives "PLN";
            ' any path ending in those letters passes, with or without a dot before them.
            Dim fileExt As String = filePath.Substring(filePath.Length - 3).ToUpper

            If fileExt = "PLN" Then
                Dim doc As New XmlDocument
                Try
                    ' Load parses the whole file at once, so malformed XML is rejected here before
                    ' any field of the plan is touched.
                    doc.Load(filePath)
                Catch ex As Exception
                    Trace.WriteLine("Invalid xml file")
                    Trace.WriteLine(ex.ToString)
                    ' Me is passed as the owner window of the warning box, and the method stops
                    ' right after it.
                    MessageBox.Show(Me, "Invalid xml file: " & filePath & vbLf & vbLf & ex.Message, "Invalid file", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End Try
                Dim ATCwaypointList As XmlNodeList = Nothing
                ' This list holds every ATCWaypoint element in document order; the SID, STAR,
                ' approach and route passes below all query it.
                Dim completewaypointList As XmlNodeList = doc.GetElementsByTagName("ATCWaypoint")


                Try
                    ' Indexing a node list past its end gives Nothing, so a missing tag makes
                    ' InnerText throw and the catch leaves gDefaultCruiseAlt unchanged.
                    Dim cruisingAlt As String = doc.GetElementsByTagName("CruisingAlt")(0).InnerText
                    If cruisingAlt IsNot Nothing Then
                        ' The text is parsed as a Double with invariant culture, then CInt rounds
                        ' half to even, so "35000.000" gives 35000 and "1500.5" gives 1500.
                        gDefaultCruiseAlt = CInt(Double.Parse(cruisingAlt, System.Globalization.CultureInfo.InvariantCulture))
                    Else
                        gDefaultCruiseAlt = 0
                    End If
                Catch ex As Exception
                    Trace.WriteLine("CruisingAlt tag not found")
                    Trace.WriteLine(ex.ToString)
                End Try

                Try
                    Dim title As String = doc.GetElementsByTagName("Title")(0).InnerText
                Catch ex As Exception
                    Trace.WriteLine("Title tag not found")
                    Trace.WriteLine(ex.ToString)
                End Try

                Try
                    ' The DepartureName text becomes the plan's Name.
                    Name = doc.GetElementsByTagName("DepartureName")(0).InnerText
                Catch ex As Exception
                    Trace.WriteLine("DepartureName tag not found")
                    Trace.WriteLine(ex.ToString)
                End Try

                Try
                    ' Any FlightRules text other than "IFR", an empty one included, makes the plan
                    ' VFR.
                    If doc.GetElementsByTagName("FlightRules")(0).InnerText = "IFR" Then
                        Type = FlightPlanType.IFR
                    Else
                        Type = FlightPlanType.VFR
                    End If
                Catch ex As Exception
                    Trace.WriteLine("FlightRules tag not found")
                    Trace.WriteLine(ex.ToString)
                End Try

                Try
                    Dim atcWptType As String = Nothing
                    ATCwaypointList = doc.GetElementsByTagName("ATCWaypoint")
                    If ATCwaypointList.Count > 0 Then
                        atcWptType = ATCwaypointList(0).InnerText
                    End If
                    ' Departure and destination share this Try block, so a missing DepartureID tag
                    ' or a failed airport lookup skips everything after it in the block,
                    ' destination included.
                    Dim departureICAO As String = doc.GetElementsByTagName("DepartureID")(0).InnerText
                    If Not String.IsNullOrEmpty(departureICAO) Then
                        ' Three-letter identifiers get a "K" prefix before lookup, so "SEA"
                        ' becomes "KSEA"; identifiers of any other length are used unchanged.
                        If departureICAO.Length = 3 Then departureICAO = "K" & departureICAO
                        DepartureAirport = FlightData.GetAirport(departureICAO, False, True)
                        DepartureAirportICAOCode = DepartureAirport.ICAO_Code
                    End If
                    Dim destinationICAO As String = doc.GetElementsByTagName("DestinationID")(0).InnerText
                    If Not String.IsNullOrEmpty(destinationICAO) Then
                        If destinationICAO.Length = 3 Then destinationICAO = "K" & destinationICAO
                        DestinationAirport = FlightData.GetAirport(destinationICAO, False, True)
                        DestinationAirportICAOCode = DestinationAirport.ICAO_Code
                    End If
                Catch ex As Exception
                    Trace.WriteLine("FlightRules tag not found")
                    Trace.WriteLine(ex.ToString)
                End Try
                ' SID and STAR plans are looked up only when gExportSIDSTARWaypoints is set; the
                ' approach lookup further down runs either way.
                If modP2AGlobals.gExportSIDSTARWaypoints Then
                    'Attempt to get SID script
                    Dim firstSidWpt = (From x In completewaypointList Where x.GetElementsByTagName("ATCWaypointType")(0).InnerText = "Departure" Select x).ToList
                    ' The waypoints typed "Departure" make up the SID in the file: the first one
                    ' supplies the procedure name, and the last one supplies the transition id and
                    ' the runway.
                    If firstSidWpt.Count > 0 Then
                        Dim firstSidNode As XmlNode = firstSidWpt.First
                        Dim sidName As String = firstSidNode("DepartureFP").InnerText
                        If Not String.IsNullOrEmpty(sidName) Then
                            ' The name must match a SID of the departure airport exactly; if none
                            ' matches, ActiveSIDPlan is left unchanged.
                            Dim sidPlan = DepartureAirport.SIDList.Find(Function(x As SID) x.Name = sidName)
                            If sidPlan IsNot Nothing Then
                                'Getting transition and runway
                                Dim lastSidNode As XmlNode = firstSidWpt.Last
                                Dim sidTransition As String = lastSidNode.Attributes("id").Value
                                ' The runway number is padded to two digits and only the
                                ' designator's first letter is appended, e.g. "9" with "LEFT"
                                ' gives "09L", the form of the navigation data's runway names.
                                Dim sidRunway As String = lastSidNode("RunwayNumberFP").InnerText.PadLeft(2, "0"c)
                                If lastSidNode("RunwayDesignatorFP") IsNot Nothing Then
                                    Dim sidRwyDesignator As String = lastSidNode("RunwayDesignatorFP").InnerText
                                    If Not String.IsNullOrEmpty(sidRwyDesignator) Then
                                        sidRunway &= sidRwyDesignator.Substring(0, 1)
                                    End If
                                End If
                                ' The plan is built from the name, a runway such as "09L" and the
                                ' id of the last departure waypoint as transition.
                                ActiveSIDPlan = DepartureAirport.GetSIDPlan(sidName, sidRunway, sidTransition)
                            End If
                        End If
                    End If
                    'Attempt to get STAR scripts
                    Dim lastStarWpt = (From x In completewaypointList Where x.GetElementsByTagName("ATCWaypointType")(0).InnerText = "Destination" Select x).ToList
                    ' Unlike the SID, a single node supplies all three parts of the STAR: the
                    ' first waypoint typed "Destination" gives the name, the transition id and the
                    ' runway.
                    If lastStarWpt.Count > 0 Then
                        Dim lastStarNode As XmlNode = lastStarWpt.First
                        Dim starName As String = lastStarNode("ArrivalFP").InnerText
                        If Not String.IsNullOrEmpty(starName) Then
                            Dim starPlan = DestinationAirport.STARList.Find(Function(x As STAR) x.Name = starName)
                            If starPlan IsNot Nothing Then
                                'Getting transition and runway
                                Dim starTransition As String = lastStarNode.Attributes("id").Value
                                ' Padded and suffixed the same way as the SID runway, so "4" with
                                ' "RIGHT" gives "04R".
                                Dim starRunway As String = lastStarNode("RunwayNumberFP").InnerText.PadLeft(2, "0"c)
                                If lastStarNode("RunwayDesignatorFP") IsNot Nothing Then
                                    Dim starRwyDesignator As String = lastStarNode("RunwayDesignatorFP").InnerText
                                    If Not String.IsNullOrEmpty(starRwyDesignator) Then
                                        starRunway &= starRwyDesignator.Substring(0, 1)
                                    End If
                                End If
                                ' If no STAR of the destination airport has this exact name,
                                ' ActiveSTARPlan is left unchanged.
                                ActiveSTARPlan = DestinationAirport.GetSTARPlan(starName, starRunway, starTransition)
                            End If
                        End If
                    End If

                End If


                'List of waypoints
                Dim wptList As List(Of Object) = (From x In completewaypointList Where x.ChildNodes(0).NodeType <> XmlNodeType.Comment Select x).ToList
                ' wptList keeps only waypoints whose first child is not an XML comment.
                ' routeWptIds is a deferred query over wptList, so it reads the list's current
                ' contents each time it is enumerated; at the transition lookup below, the
                ' approach waypoints have not yet been removed.
                Dim routeWptIds = From x In wptList Select x.Attributes("id").Value

                'Attempt to get the approach script
                Dim lastApprWpt = (From x In completewaypointList Where x.GetElementsByTagName("ApproachFix")(0).InnerText Select x).ToList
                ' The query just above keeps waypoints whose ApproachFix text converts to True;
                ' the first of them supplies the approach type and runway.
                If lastApprWpt.Count > 0 Then
                    Dim approachType = lastApprWpt.First()("ApproachTypeFP").InnerText
                    ' Padded to two digits like the SID runway, so "27" stays "27" and "9" becomes
                    ' "09".
                    Dim apprRunway As String = CStr(lastApprWpt.First()("RunwayNumberFP").InnerText).PadLeft(2, "0"c)
                    If lastApprWpt.First()("RunwayDesignatorFP") IsNot Nothing Then
                        Dim apprRwyDesignator = lastApprWpt.First()("RunwayDesignatorFP").InnerText
                        If Not String.IsNullOrEmpty(CStr(apprRwyDesignator)) Then
                            ' Enumerable.First on the string takes its first character, the same
                            ' as Substring(0, 1) in the SID and STAR code.
                            apprRunway &= Enumerable.First(apprRwyDesignator).ToString
                        End If
                    End If
                    ' The final approach must match both the runway name built above and the
                    ' approach type; FirstOrDefault gives Nothing when none does, and then no
                    ' approach is set.
                    Dim finalAppr = (From appr In DestinationAirport.FINALApproaches Where appr.RunwayName = apprRunway AndAlso appr.TypeName = approachType Select appr).FirstOrDefault
                    If finalAppr IsNot Nothing Then
                        ' The transition must be on the very same runway object (compared with Is)
                        ' and have a name that also appears as a route waypoint id. For example, a
                        ' route through fix "ABC" picks a transition "ABC" on that runway; with no
                        ' such match, an empty transition name is passed below.
                        Dim apprTransition = (From trans In DestinationAirport.APPRTransitions Where trans.Runway Is finalAppr.Runway AndAlso routeWptIds.Contains(trans.Name) Select trans).FirstOrDefault
                        If apprTransition IsNot Nothing Then
                            ActiveApproachPlan = DestinationAirport.GetApproachPlan(CStr(approachType), apprRunway, apprTransition.Name)
                        Else
                            ActiveApproachPlan = DestinationAirport.GetApproachPlan(CStr(approachType), apprRunway, "")
                        End If
                        If ActiveApproachPlan IsNot Nothing AndAlso modP2AGlobals.gExportSIDSTARWaypoints Then
                            ' The identifiers are copied into a List once, so RemoveAll below
                            ' tests each waypoint against a fixed set.
                            Dim apprWptIds = (From w In ActiveApproachPlan.ActiveWaypoints Select w.Identifier).ToList
                            ' Waypoints that belong to the chosen approach are dropped so they are
                            ' not added again as en-route waypoints. Without the flag the approach
                            ' is not kept (below), so they stay in the route, as SID and STAR
                            ' waypoints do.
                            wptList.RemoveAll(Function(x) apprWptIds.Contains(x.Attributes("id").Value))
                        End If
                    End If
                End If
                ' The approach lookup above runs whatever this flag holds; without it the plan
                ' found is dropped here, and its waypoints were left in wptList.
                If Not modP2AGlobals.gExportSIDSTARWaypoints Then
                    ActiveApproachPlan = Nothing
                End If

                Try
                    ' An index loop is used because the airport case depends on the waypoint's
                    ' position in the list.
                    For i As Integer = 0 To wptList.Count - 1
                        Dim node = wptList(i)
                        Dim countryCode As String = ""
                        ' The region code stays empty when the ICAO or ICAORegion element is
                        ' absent; it is stored on new navaids and used to check the region of
                        ' matched fixes.
                        If node("ICAO") IsNot Nothing Then
                            Dim icaoRegion As XmlNode = node("ICAO")("ICAORegion")
                            If icaoRegion IsNot Nothing Then
                                countryCode = icaoRegion.InnerText
                            End If
                        End If
                        Dim wptName As String = node.Attributes("id").Value
                        Dim newWpt As FPWpt = Nothing
                        ' The WorldPosition text selects the conversion; a node whose text matches
                        ' none of the cases adds no waypoint.
                        Dim wptType As Object = node("WorldPosition").InnerText
                        Select Case wptType
                            Case "AIRPORT"
                                '--> airport object
                                If i > 0 Then
                                    If i < wptList.Count - 1 Then 'the FS file can potentially contain a series of "throwaway" waypoints at the beginning of the flight plan. This fix will avoid having a waypoint with departure airport code...
                                        ' Only airports strictly between the first and last
                                        ' entries get here; with five waypoints, indexes 1 to 3.
                                        ' They are added at once, skip the airway step below, and
                                        ' are dropped silently when the lookup finds nothing.
                                        Dim apt As Airport = FlightData.GetAirport(wptName, False, True)
                                        If apt IsNot Nothing Then
                                            ActiveRouteWpts.Add(New FPWpt(apt))
                                        End If
                                    End If
                                End If
                            Case "VOR"
                                ' BasePosition is split on commas: the first part is latitude, the
                                ' second longitude, and the third is read as magnetic variation
                                ' when a station has to be created.
                                Dim coordArray As Object = node("BasePosition").InnerText.Split(CChar(","))
                                Dim lat As Double = Geo.DegLatToDec(coordArray(0))
                                Dim lon As Double = Geo.DegLonToDec(coordArray(1))
                                Dim gpt As New GeoPoint(CSng(lat), CSng(lon))
                                ' The lookup finds the VOR with this identifier that is nearest to
                                ' the file's position.
                                Dim vorStation = FlightData.GetNearestVOR(wptName, gpt)
                                If vorStation IsNot Nothing Then
                                    If gpt.DistanceFrom(vorStation.Position) > 10 Then 'Distance between imported and nearest VOR is more than 10 nm, ignore nearest VOR and create custom one
                                        ' The replacement keeps the far station's frequency, type
                                        ' and magnetic variation but takes its position and region
                                        ' from the file.
                                        vorStation = New VOR With {
                                        .Identifier = wptName,
                                        .Name = wptName,
                                        .Frequency = vorStation.Frequency,
                                        .Type = vorStation.Type,
                                        .Position = gpt,
                                        .MagVar = vorStation.MagVar,
                                        .CountryCode = countryCode
                                    }
                                    End If
                                End If
                                If vorStation Is Nothing Then 'No VOR found close enough to imported, create new one
                                    Dim wptMagVar As Double = Val(coordArray(2))
                                    ' With no VOR of that name, the fix still becomes a VOR; its
                                    ' position and magnetic variation come from the file, and its
                                    ' frequency and type take the fixed values below. Val gives 0
                                    ' for a third field that does not start with a number.
                                    vorStation = New VOR With {
                                    .Identifier = wptName,
                                    .Name = wptName,
                                    .Frequency = 114.8,
                                    .Type = VORILSType.VOR_LOW,
                                    .Position = gpt,
                                    .MagVar = wptMagVar,
                                    .CountryCode = countryCode
                                }
                                End If
                                newWpt = New FPWpt(vorStation)
                                ' Via gets the raw airway text here; the shared airway step
                                ' further down replaces it with the airway's identifier when the
                                ' lookup succeeds.
                                Dim prevEnFr As XmlNode = node("NEXT_ATC_AIRWAY")
                                If prevEnFr IsNot Nothing Then
                                    Dim awy = FlightData.GetAirway(prevEnFr.InnerText, newWpt.Fix)
                                    newWpt.Via = prevEnFr.InnerText
                                End If
                            Case "NDB"
                                Dim coordArray As Object = node("BasePosition").InnerText.Split(CChar(","))
                                Dim lat As Double = Geo.DegLatToDec(coordArray(0))
                                Dim lon As Double = Geo.DegLonToDec(coordArray(1))
                                Dim gpt As New GeoPoint(CSng(lat), CSng(lon))
                                Dim ndbStation = FlightData.GetNearestNDB(wptName, gpt)
                                If ndbStation IsNot Nothing Then
                                    If gpt.DistanceFrom(ndbStation.Position) > 10 Then 'Distance between imported and nearest NDB is more than 10 nm, ignore nearest NDB and create custom one
                                        ' As with VORs, the replacement keeps the far beacon's
                                        ' frequency and magnetic variation but takes its position
                                        ' and region from the file.
                                        ndbStation = New NDB With {
                                        .Identifier = wptName,
                                        .Name = wptName,
                                        .Frequency = ndbStation.Frequency,
                                        .Position = gpt,
                                        .MagVar = ndbStation.MagVar,
                                        .CountryCode = countryCode
                                    }
                                    End If
                                End If
                                If ndbStation Is Nothing Then 'No NDB found close enough to imported, create new one
                                    Dim wptMagVar As Double = Val(coordArray(2))
                                    ' Fallback NDB built the same way as the VOR one, with a fixed
                                    ' frequency and the file's magnetic variation.
                                    ndbStation = New NDB With {
                                    .Identifier = wptName,
                                    .Name = wptName,
                                    .Frequency = 434,
                                    .Position = gpt,
                                    .MagVar = wptMagVar,
                                    .CountryCode = countryCode
                                }
                                End If
                                newWpt = New FPWpt(ndbStation)
                                Dim prevEnFr As XmlNode = node("NEXT_ATC_AIRWAY")
                                If prevEnFr IsNot Nothing Then
                                    ' Owner is set here already; the shared airway step below
                                    ' repeats the same lookup and sets the same fields again.
                                    newWpt.Via = prevEnFr.InnerText
                                    Dim awy = FlightData.GetAirway(prevEnFr.InnerText, newWpt.Fix)
                                    If awy IsNot Nothing Then
                                        newWpt.Owner = awy
                                        newWpt.OwnerType = FPWptOwnerType.Route
                                    End If
                                End If
                            Case "USER", "LATLONG"
                                Dim coordArray As Object = node("BasePosition").InnerText.Split(CChar(","))
                                Dim lat As Double = Geo.DegLatToDec(coordArray(0))
                                Dim lon As Double = Geo.DegLonToDec(coordArray(1))
                                Dim gpt As New GeoPoint(CSng(lat), CSng(lon))
                                ' User and lat/long points are not looked up; they become
                                ' user-defined fixes at the file's position.
                                newWpt = New FPWpt(New NavFix With {
                                .Identifier = wptName,
                                .Position = gpt,
                                .CountryCode = countryCode,
                                .Type = NavFixType.UserDefined
                            })
                            Case "INTERSECTION", "WAYPOINT", "J-WAYPOINT"
                                Dim coordArray As Object = node("BasePosition").InnerText.Split(CChar(","))
                                Dim lat As Double = Geo.DegLatToDec(coordArray(0))
                                Dim lon As Double = Geo.DegLonToDec(coordArray(1))
                                Dim gpt As New GeoPoint(CSng(lat), CSng(lon))
                                ' Coordinate-style names are replaced by a name generated from the
                                ' position: every seven-character name, and five-character names
                                ' that are numeric once N, S, E and W are stripped. For example,
                                ' "4530N" strips to "4530" and is renamed.
                                If wptName.Length = 7 Then
                                    wptName = LatLonToWptName(lat, lon)
                                ElseIf wptName.Length = 5 Then
                                    If IsNumeric(wptName.Replace("N", "").Replace("S", "").Replace("E", "").Replace("W", "")) Then
                                        wptName = LatLonToWptName(lat, lon)
                                    End If
                                End If
                                Dim wptNavFix As NavFix = FlightData.GetNearestNavFix(wptName, gpt)
                                ' A new fix is made when no fix is found, or when the file gives a
                                ' region that differs from the found fix's region; with an empty
                                ' region, any found fix is accepted.
                                If wptNavFix Is Nothing OrElse IIf(String.IsNullOrEmpty(countryCode), False, wptNavFix.CountryCode <> countryCode) Then
                                    'Creating a new NavFix just for the sake of conversion
                                    Dim wptMagVar As Double = Val(coordArray(2))
                                    ' The new identifier gets a "*" suffix, so "ABCDE" becomes
                                    ' "ABCDE*" and stays apart from the navigation data's own
                                    ' "ABCDE".
                                    wptNavFix = New NavFix With {
                                    .Identifier = wptName & "*",
                                    .Position = gpt,
                                    .MagVar = wptMagVar,
                                    .CountryCode = countryCode
                                }
                                    ' The fix type follows the same WorldPosition text that chose
                                    ' this case.
                                    Select Case node("WorldPosition").InnerText
                                        Case "INTERSECTION"
                                            wptNavFix.Type = NavFixType.Named
                                        Case "WAYPOINT"
                                            wptNavFix.Type = NavFixType.Waypoint
                                        Case "J-WAYPOINT"
                                            wptNavFix.Type = NavFixType.Terminal_Waypoint
                                    End Select
                                End If
                                newWpt = New FPWpt(wptNavFix)
                        End Select
                        ' Shared airway step for every converted waypoint: empty airway text is
                        ' skipped. When the airway is found by name and fix, Via becomes its
                        ' identifier and the waypoint is owned by it as a route segment.
                        If newWpt IsNot Nothing Then
                            '--> add to list of route waypoints
                            Dim prevEnFr As XmlNode = node("NEXT_ATC_AIRWAY")
                            If prevEnFr IsNot Nothing Then
                                If Not String.IsNullOrEmpty(prevEnFr.InnerText) Then
                                    Dim awy = FlightData.GetAirway(prevEnFr.InnerText, newWpt.Fix)
                                    If awy IsNot Nothing Then
                                        newWpt.Via = awy.Identifier
                                        newWpt.Owner = awy
                                        newWpt.OwnerType = FPWptOwnerType.Route
                                    End If
                                End If
                            End If
                        End If
                        ' Waypoints are appended in file order, after any airports added earlier
                        ' in the loop.
                        If newWpt IsNot Nothing Then ActiveRouteWpts.Add(newWpt)
                    Next

                    ' Runs only if the whole loop finishes; an exception midway leaves the
                    ' waypoints added so far in ActiveRouteWpts and does not rebuild the route.
                    BuildFPRoute(True)
                Catch ex As Exception
                    ' A failure while building waypoints writes the same trace text as an XML load
                    ' failure, but shows the user no message.
                    Trace.WriteLine("Invalid xml file")
                    Trace.WriteLine(ex.ToString)
                End Try


            End If
        End If
    End Sub

End Class
