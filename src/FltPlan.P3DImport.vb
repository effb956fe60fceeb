' Rebuilds this flight plan from a PLN XML file. The file is loaded, and a file whose
' FormatVersion is 3.2 is handed to ImportFromMSFSFile. Otherwise header fields (cruise altitude,
' title, IFR/VFR, departure and destination) are read, then each ATCWaypoint is turned into an
' FPWpt and added in file order. Waypoints whose ATCAirway names a SID, STAR or approach instead
' of an airway are dropped and remembered, so that procedure plans can be built from them once the
' loop ends. The global gFlightPlanLoading flag is raised only during that phase, and BuildFPRoute
' runs last on whatever was added.
Imports System.IO
Imports System.Linq
Imports System.Xml

Partial Public Class FltPlan

    ''' <summary>
    ''' Charge un plan de vol au format P3D (PLN)
    ''' </summary>
    Sub ImportFromP3DFile(filePath As String)

        ' Identifiers of waypoints that matched an already found procedure, passed later as
        ' transition names. The SID and STAR ones are overwritten by each further match, so the
        ' last matching waypoint wins. The approach one is set only by the first match.
        Dim lFoundSidVia As String
        Dim lFoundStarVia As String
        Dim lFoundAPRVia As String

        ' These stay Nothing until the first waypoint whose Via resolves to that kind of
        ' procedure. After that, later waypoints are matched only by comparing Via with the
        ' procedure's name.
        Dim newSid As SID
        Dim newSTAR As STAR
        Dim newAPR As FINALApproach
        ' Assigned only if DepartureID was read without an exception; otherwise it stays Nothing,
        ' which the SID runway choice below allows for.
        Dim rwyElements As XmlNodeList

        ' A missing file returns before ClearFlightPlan, so the current plan is left as it was.
        If Not File.Exists(filePath) Then
            Return
        End If

        ' Only the last three characters are compared after ToUpper, so "route.pln" and
        ' "ROUTE.PLN" both pass; any other name does nothing and shows no message.
        If filePath.Substring(filePath.Length - 3).ToUpper = "PLN" Then

            ' The plan is cleared before parsing, so a file that fails to load leaves an empty
            ' plan rather than the previous one.
            ClearFlightPlan()

            Dim docXml As New XmlDocument
            ' With no resolver, the loader does not fetch external DTDs or entities referenced by
            ' the file.
            docXml.XmlResolver = Nothing
            Dim versionElements As XmlNodeList
            Dim wptElements, wptIcaoElmts, wptTypeElmts As XmlNodeList

            Try
                docXml.Load(filePath)
            Catch ex As Exception
                ' After a load failure the method carries on with an empty document: every tag
                ' lookup below finds nothing, the loop runs zero times and an empty route is
                ' built.
                Trace.WriteLine("Erreur lecture fichier plan de vol ")
                Trace.WriteLine(ex.ToString)
                MessageBox.Show(Me, "Erreur lecture fichier plan de vol " & filePath & vbCrLf & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End Try

            ' Tester si c'est un format MSFS
            versionElements = docXml.GetElementsByTagName("FormatVersion")
            ' When the element exists, it is the only signal used to tell the two PLN dialects
            ' apart.
            If versionElements.Count > 0 Then
                If versionElements.Item(0).InnerText = "3.2" Then
                    ' ImportFromMSFSFile gets the path and does all the work, and nothing below
                    ' runs for this file.
                    Me.ImportFromMSFSFile(filePath)
                    Exit Sub
                End If
            End If

            ' These three lists are read in parallel by index i in the loop, so the code relies on
            ' each ATCWaypoint holding exactly one WorldPosition and one ATCWaypointType, in the
            ' same order.
            wptElements = docXml.GetElementsByTagName("ATCWaypoint")
            wptIcaoElmts = docXml.GetElementsByTagName("WorldPosition")
            wptTypeElmts = docXml.GetElementsByTagName("ATCWaypointType")

            Try
                ' A missing element makes Item(0) return Nothing, and reading InnerText then
                ' throws into the Catch, leaving CruiseAltitude unchanged.
                Dim cruiseAltNode As String = docXml.GetElementsByTagName("CruisingAlt")(0).InnerText
                If Not cruiseAltNode Is Nothing Then
                    ' The value is parsed as a Double first so that a decimal text is accepted,
                    ' then CInt rounds to the nearest integer with ties to even, e.g. 35000.5
                    ' gives 35000.
                    Me.CruiseAltitude = CInt(Double.Parse(cruiseAltNode))
                Else
                    Me.CruiseAltitude = 0
                End If

            Catch ex As Exception
                Trace.WriteLine("Trouvé pas palier PMS")
                Trace.WriteLine(ex.ToString)
            End Try

            Try
                Dim procType As String = docXml.GetElementsByTagName("ProcedureType")(0).InnerText
            Catch ex As Exception
                Trace.WriteLine("Trouvé pas ProcedureType PMS")
                Trace.WriteLine(ex.ToString)
            End Try

            Try
                ' The file's Title becomes the plan's Name; when it is missing, Name keeps
                ' whatever value it had.
                Name = docXml.GetElementsByTagName("Title")(0).InnerText
            Catch ex As Exception
                Trace.WriteLine("Trouvé pas Name PMS")
                Trace.WriteLine(ex.ToString)
            End Try

            Try
                ' Any FPType text other than exactly "IFR" gives VFR; a missing element leaves
                ' Type unchanged.
                If docXml.GetElementsByTagName("FPType")(0).InnerText = "IFR" Then
                    Type = FlightPlanType.IFR
                Else
                    Type = FlightPlanType.VFR
                End If
            Catch ex As Exception
                Trace.WriteLine("Trouvé pas FPType PMS")
                Trace.WriteLine(ex.ToString)
            End Try

            ' Définir l'origine 
            Try
                ' Aéroport de départ
                Dim depAptICAO As String = docXml.GetElementsByTagName("DepartureID")(0).InnerText
                If Not String.IsNullOrEmpty(depAptICAO) Then
                    ' A three-letter identifier gets a "K" prefix, e.g. "SEA" becomes "KSEA";
                    ' identifiers of any other length are used as given.
                    If depAptICAO.Length = 3 Then depAptICAO = "K" & depAptICAO
                    SetDepartureAirport(depAptICAO, False)
                End If

                ' This is read between the two airports, so a missing DepartureID throws before it
                ' and also skips the destination.
                rwyElements = docXml.GetElementsByTagName("DepartureRunwayIndex")

                ' Aéroport de destination
                Dim arrAptICAO As String = docXml.GetElementsByTagName("DestinationID")(0).InnerText
                If Not String.IsNullOrEmpty(arrAptICAO) Then
                    If arrAptICAO.Length = 3 Then arrAptICAO = "K" & arrAptICAO
                    SetDestinationAirport(arrAptICAO, False)
                End If

            Catch ex As Exception
                ' Logged only. Without a departure or destination airport, the SID and STAR
                ' lookups in the loop are still made with whatever airports the plan holds.
                Trace.WriteLine("No DepartureID/DestinationID")
                Trace.WriteLine(ex.ToString)
            End Try

            Dim lRwyFromNums As New List(Of NavFix)
            Dim lRwyToNums As New List(Of NavFix)


            Try
                ' Set for the whole waypoint and procedure phase; the Finally block resets it even
                ' when an exception ends that phase early.
                gFlightPlanLoading = True

                For i As Integer = 0 To wptElements.Count - 1

                    Dim wpt As XmlNode = wptElements.Item(i)
                    Dim wptCCode As String = ""
                    ' The country code comes from ICAO/ICAORegion and stays empty when either
                    ' element is absent; the VOR, NDB and named-fix lookups below compare against
                    ' it.
                    If Not wpt("ICAO") Is Nothing Then
                        Dim icaoRegionNode As XmlNode = wpt("ICAO").SelectSingleNode("ICAORegion")
                        If Not icaoRegionNode Is Nothing Then
                            wptCCode = icaoRegionNode.InnerText
                        End If
                    End If
                    ' A waypoint without an id attribute throws and ends the loop. The waypoints
                    ' added so far stay, and the route is still built.
                    Dim wptIdent As String = wpt.Attributes("id").Value
                    Dim fpWpt As FPWpt = Nothing

                    ' The type is read from the parallel list at the same index as the waypoint.
                    Select Case wptTypeElmts(i).InnerText

                        Case "Airport"
                            ' Airports are kept only between the first and last entries, which are
                            ' the departure and destination already set from the header. With five
                            ' waypoints, only indices 1 to 3 can add an airport.
                            If i > 0 AndAlso i < wptElements.Count - 1 Then
                                Dim newApt As Airport = FlightData.GetAirport(wptIdent, False, True)
                                If Not newApt Is Nothing Then
                                    fpWpt = New FPWpt(newApt)
                                End If
                            End If

                        Case "VOR"
                            ' WorldPosition is comma separated: field 0 is latitude, field 1
                            ' longitude, and field 2 is read with Val as the magnetic variation
                            ' when a new fix has to be made.
                            Dim wptPosStr As String() = wptIcaoElmts(i).InnerText.Split(",")
                            Dim wLat As Double = Geo.DegLatToDec(wptPosStr(0))
                            Dim wLon As Double = Geo.DegLonToDec(wptPosStr(1))
                            Dim pos As New GeoPoint With {.Latitude = wLat, .Longitude = wLon}

                            Dim newWpt As VOR = FlightData.GetNearestVOR(wptIdent, pos)
                            ' The database VOR is kept only if it lies within 10 of the file
                            ' position and has the same country code; an empty code in the file
                            ' therefore also forces a copy. The copy uses the file's identifier,
                            ' position and country code, and keeps the found VOR's frequency, type
                            ' and MagVar.
                            If Not newWpt Is Nothing AndAlso (pos.GetDistanceBetweenPoints(newWpt.Position) > 10 OrElse newWpt.CountryCode <> wptCCode) Then
                                newWpt = New VOR With {.Identifier = wptIdent, .Name = wptIdent, .Frequency = newWpt.Frequency, .Type = newWpt.Type, .Position = pos, .CountryCode = wptCCode, .MagVar = newWpt.MagVar}
                            ElseIf newWpt Is Nothing Then
                                ' Val returns 0 when the field does not start with a number.
                                Dim decliMagn As Double = Val(wptPosStr(2))
                                newWpt = New VOR With {.Identifier = wptIdent, .Name = wptIdent, .Frequency = 0, .Type = VORILSType.VOR_LOW, .Position = pos, .CountryCode = wptCCode, .MagVar = decliMagn}
                            End If
                            fpWpt = New FPWpt(newWpt)

                            ' The general block after the Select repeats this airway lookup for
                            ' every type. It is that block that decides whether the Via is a
                            ' procedure.
                            Dim airwayNode As XmlNode = wpt("ATCAirway")
                            If Not airwayNode Is Nothing Then
                                fpWpt.Via = airwayNode.InnerText

                                Dim newAirway As Airway = FlightData.GetAirway(fpWpt.Via, fpWpt.Fix)
                                If Not newAirway Is Nothing Then
                                    fpWpt.Owner = newAirway
                                    fpWpt.OwnerType = FPWptOwnerType.Route
                                End If
                            End If

                        Case "NDB"
                            Dim wptPosStr As String() = wptIcaoElmts(i).InnerText.Split(",")
                            Dim wLat As Double = Geo.DegLatToDec(wptPosStr(0))
                            Dim wLon As Double = Geo.DegLonToDec(wptPosStr(1))
                            Dim pos As New GeoPoint With {.Latitude = wLat, .Longitude = wLon}

                            ' Same rule as for VORs: the nearest NDB must lie within 10 and share
                            ' the country code, otherwise a copy at the file's position replaces
                            ' it.
                            Dim newWpt As NDB = FlightData.GetNearestNDB(wptIdent, pos)
                            If Not newWpt Is Nothing AndAlso (pos.GetDistanceBetweenPoints(newWpt.Position) > 10 OrElse newWpt.CountryCode <> wptCCode) Then
                                newWpt = New NDB With {.Identifier = wptIdent, .Name = wptIdent, .Frequency = newWpt.Frequency, .Position = pos, .CountryCode = wptCCode, .MagVar = newWpt.MagVar}
                            ElseIf newWpt Is Nothing Then
                                Dim decliMagn As Double = Val(wptPosStr(2))
                                newWpt = New NDB With {.Identifier = wptIdent, .Name = wptIdent, .Frequency = 0, .Position = pos, .MagVar = decliMagn}
                            End If
                            fpWpt = New FPWpt(newWpt)

                            Dim airwayNode As XmlNode = wpt("ATCAirway")
                            If Not airwayNode Is Nothing Then
                                fpWpt.Via = airwayNode.InnerText

                                Dim newAirway As Airway = FlightData.GetAirway(fpWpt.Via, fpWpt.Fix)
                                If Not newAirway Is Nothing Then
                                    fpWpt.Owner = newAirway
                                    fpWpt.OwnerType = FPWptOwnerType.Route
                                End If
                            End If


                        ' These types are never looked up in the navigation data; they always
                        ' become a user-defined fix at the file's position.
                        Case "Intersection", "UserWaypoint"
                            Dim wptPosStr As String() = wptIcaoElmts(i).InnerText.Split(",")
                            Dim wLat As Double = Geo.DegLatToDec(wptPosStr(0))
                            Dim wLon As Double = Geo.DegLonToDec(wptPosStr(1))
                            Dim pos1 As New GeoPoint With {.Latitude = wLat, .Longitude = wLon}
                            Dim newWpt1 As New NavFix With {.Identifier = wptIdent, .CountryCode = wptCCode, .Position = pos1, .Type = NavFixType.UserDefined}
                            fpWpt = New FPWpt(newWpt1)

                        Case "TERMINAL-WAYPOINT", "ENROUTE-WAYPOINT", "NAMED"
                            Dim wptPosStr As String() = wptIcaoElmts(i).InnerText.Split(",")
                            Dim wLat As Double = Geo.DegLatToDec(wptPosStr(0))
                            Dim wLon As Double = Geo.DegLonToDec(wptPosStr(1))
                            Dim pos1 As New GeoPoint With {.Latitude = wLat, .Longitude = wLon}

                            ' Any 7-character identifier, or a 5-character one that is all digits
                            ' once N, S, E and W are removed (e.g. "N4512"), is treated as a
                            ' coordinate name and rebuilt from the latitude and longitude.
                            If wptIdent.Length = 7 Then
                                wptIdent = GetIdentFromLatLon(wLat, wLon)
                            ElseIf wptIdent.Length = 5 AndAlso IsNumeric(wptIdent.Replace("N", "").Replace("S", "").Replace("E", "").Replace("W", "")) Then
                                wptIdent = GetIdentFromLatLon(wLat, wLon)
                            End If

                            Dim newWpt As NavFix = FlightData.GetNearestNavFix(wptIdent, pos1)
                            ' The tolerance here is 1 rather than 10, and the country is compared
                            ' only when the file gives one. OrElse stops before IIf when no fix
                            ' was found; IIf evaluates all its arguments, so it would otherwise
                            ' read CountryCode from Nothing.
                            If newWpt Is Nothing OrElse pos1.GetDistanceBetweenPoints(newWpt.Position) > 1 OrElse IIf(Not String.IsNullOrEmpty(wptCCode), newWpt.CountryCode <> wptCCode, False) Then
                                Dim decliMagn As Double = Val(wptPosStr(2))
                                ' Unmatched fixes get " Pseudo-VOR" appended to the identifier and
                                ' are typed from the file's waypoint type.
                                newWpt = New NavFix With {.Identifier = wptIdent & " Pseudo-VOR", .Position = pos1, .CountryCode = wptCCode, .MagVar = decliMagn}
                                Select Case wptTypeElmts(i).InnerText
                                    Case "TERMINAL-WAYPOINT"
                                        newWpt.Type = NavFixType.Terminal_Waypoint
                                    Case "ENROUTE-WAYPOINT"
                                        newWpt.Type = NavFixType.Waypoint
                                    Case "NAMED"
                                        newWpt.Type = NavFixType.Named
                                End Select
                            End If
                            fpWpt = New FPWpt(newWpt)

                        Case Else
                            ' Unknown types leave fpWpt as Nothing, so the waypoint is skipped.
                            Dim xxx As String = wptTypeElmts(i).InnerText
                    End Select

                    If Not fpWpt Is Nothing Then
                        Dim airwayNode As XmlNode = wpt("ATCAirway")
                        If Not airwayNode Is Nothing Then
                            fpWpt.Via = airwayNode.InnerText

                            ' When the Via is not an airway holding this fix, it is tried as a
                            ' SID, then a STAR, then an approach. Each stage runs only if the
                            ' previous one did not drop the waypoint.
                            Dim newAirway As Airway = FlightData.GetAirway(fpWpt.Via, fpWpt.Fix)
                            If newAirway Is Nothing Then

                                If newSid Is Nothing Then
                                    newSid = FlightData.GetSID(fpWpt.Via, DepartureAirport)
                                    If Not newSid Is Nothing Then
                                        ' C'est un SID 
                                        fpWpt = Nothing
                                    End If

                                Else
                                    If Not newSid Is Nothing Then
                                        If fpWpt.Via = newSid.Name Then
                                            lFoundSidVia = fpWpt.Identifier
                                            fpWpt = Nothing
                                        End If

                                    End If
                                End If

                                ' Same as for the SID, but looked up at the destination airport.
                                ' The first STAR waypoint does not set lFoundStarVia; only later
                                ' matching waypoints do.
                                If newSTAR Is Nothing AndAlso Not fpWpt Is Nothing Then
                                    newSTAR = FlightData.GetSTAR(fpWpt.Via, DestinationAirport)
                                    If Not newSTAR Is Nothing Then
                                        ' c'est un star
                                        fpWpt = Nothing
                                    End If
                                Else
                                    If Not newSTAR Is Nothing AndAlso Not fpWpt Is Nothing Then
                                        If fpWpt.Via = newSTAR.Name Then
                                            lFoundStarVia = fpWpt.Identifier
                                            fpWpt = Nothing
                                        End If
                                    End If
                                End If

                                If newAPR Is Nothing AndAlso Not fpWpt Is Nothing Then
                                    ' Unlike the SID and STAR, the first approach waypoint records
                                    ' its identifier as the transition, and later matches by
                                    ' ApprName are dropped without recording anything.
                                    newAPR = FlightData.GetApproach(fpWpt.Via, DestinationAirportICAOCode)
                                    If Not newAPR Is Nothing Then
                                        ' C'est un APR
                                        lFoundAPRVia = fpWpt.Identifier
                                        fpWpt = Nothing
                                    End If
                                Else
                                    If Not newAPR Is Nothing AndAlso Not fpWpt Is Nothing Then
                                        If fpWpt.Via = newAPR.ApprName Then
                                            fpWpt = Nothing
                                        End If
                                    End If
                                End If


                                ' A waypoint whose Via is neither an airway nor a procedure is
                                ' kept only if the route already has a point within 250 of it. For
                                ' example, such a waypoint at index 0 is always dropped because
                                ' the route is still empty.
                                If Not fpWpt Is Nothing Then
                                    ' pas trouvé le SID ou le STAR
                                    If Me.Route.Count > 0 AndAlso Me.Route.Last.Position.GetDistanceBetweenPoints(fpWpt.Position) < 250 Then

                                        ' si l'airway n'existe pas, le marquer
                                        newAirway = FlightData.GetAirway(fpWpt.Via)
                                        If newAirway Is Nothing Then
                                            fpWpt.Via &= " Pseudo-VOR"
                                        Else
                                            ' trouvé un airway pas spécifié dans le plan de vol, probablement parce que tout 
                                            ' est dans la liste de waypoints. 
                                            fpWpt.Owner = newAirway
                                            fpWpt.OwnerType = FPWptOwnerType.Route
                                        End If

                                    Else
                                        fpWpt = Nothing
                                    End If
                                End If

                            Else
                                ' The airway contains this fix, so the waypoint belongs to that
                                ' route segment.
                                fpWpt.Owner = newAirway
                                fpWpt.OwnerType = FPWptOwnerType.Route
                            End If

                        End If

                    End If

                    If Not fpWpt Is Nothing Then
                        ' Waypoints are added in file order, so route order follows the
                        ' ATCWaypoint order.
                        AddWaypoint(fpWpt)
                    End If

                Next

                ' Without this setting, the procedure waypoints dropped in the loop are simply
                ' left out, and no SID, STAR or approach plan is built.
                If modP2AGlobals.gExportSIDSTARWaypoints Then
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' Départ
                    If Not newSid Is Nothing Then
                        Dim lFoundRwy As String = ""
                        ' The file's index is prefixed with "RW", e.g. "27L" gives "RW27L". The
                        ' active departure runway is used only when the file has no
                        ' DepartureRunwayIndex.
                        If Not rwyElements Is Nothing AndAlso rwyElements.Count > 0 Then
                            ' The runway string is the file's runway index prefixed with
                            ' "RW". The active departure runway applies only when the file
                            ' has no index.
                            lFoundRwy = "RW" & rwyElements(0).InnerText
                        Else
                            lFoundRwy = DepartureAirport.ActiveDepartureRunway.Name
                        End If

                        ' The transition passed is the last matching SID waypoint's identifier. It
                        ' stays unassigned when only one waypoint named the SID.
                        ActiveSIDPlan = DepartureAirport.CreateSIDPlan(lFoundRwy, newSid.Name, lFoundSidVia)
                    End If

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' STAR
                    If Not newSTAR Is Nothing Then
                        Dim enrTrans As String = ""
                        ' The STAR transition is matched by name against the last recorded STAR
                        ' waypoint. If none matches and the plan has active route waypoints, the
                        ' NavData c_NONE_ENR_TRANS transition is used; otherwise the transition
                        ' name stays empty.
                        Dim newTrans As STAR = newSTAR.EnrouteTransitions.Find(Function(trn) trn.Name = lFoundStarVia)
                        If newTrans Is Nothing Then
                            If ActiveRouteWpts.Count > 0 Then
                                newTrans = newSTAR.EnrouteTransitions.Find(Function(t) t.Name = NavData.c_NONE_ENR_TRANS)
                            End If
                        End If

                        If Not newTrans Is Nothing Then
                            enrTrans = newTrans.Name
                        End If

                        ' The active arrival runway is tried first.
                        ActiveSTARPlan = DestinationAirport.CreateSTARPlan(DestinationAirport.ActiveArrivalRunway.Name, newSTAR.Name, enrTrans)

                        ' A STAR that cannot be built for the active arrival runway is retried on
                        ' the STAR's own runway, and the IFR arrival runway is then set to that runway.
                        If ActiveSTARPlan Is Nothing Then
                            ' Le STAR ne commence pas au seuil des pistes sélectionnées 
                            ActiveSTARPlan = DestinationAirport.CreateSTARPlan(newSTAR.RunwayName, newSTAR.Name, enrTrans)
                            ' The runway is switched only when the retry on the STAR's own runway
                            ' gives a plan; if both attempts fail, ActiveSTARPlan stays Nothing.
                            If Not ActiveSTARPlan Is Nothing Then
                                Dim rwy As Runway = DestinationAirport.GetRunway(newSTAR.RunwayName)
                                DestinationAirport.SetIFRArrivalRunway(rwy, True)
                            End If
                        End If
                    End If

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' APPROACH
                    If Not newAPR Is Nothing Then
                        Dim aprTrans As String = ""
                        ' The approach transition is looked up with the identifier of the first
                        ' waypoint that named the approach.
                        Dim newTrans As APPRTransition = newAPR.GetTransition(lFoundAPRVia)
                        If Not newTrans Is Nothing Then
                            aprTrans = newTrans.Name
                        End If

                        ' The plan is fetched by FullName, although waypoints were matched against
                        ' ApprName in the loop.
                        ActiveApproachPlan = DestinationAirport.GetApproachPlan(newAPR.FullName, aprTrans)

                    End If

                End If

            Catch ex As Exception
                ' Errors here are only traced and no message is shown. Waypoints already added
                ' remain, and the route is still built below.
                Trace.WriteLine("Erreur lecture fichier plan de vol ")
                Trace.WriteLine(ex.ToString)
            Finally
                gFlightPlanLoading = False
            End Try

            '''''''
            BuildFPRoute(False)

            ' After BuildFPRoute, the presence of any SEGMENT_MARKER entry in Route is what
            ' triggers this warning.
            If Route.FindAll(Function(r) r.Type = FPWptType.SEGMENT_MARKER).Count > 0 Then
                MessageBox.Show(Me, "Waypoints in the flight plan may be omitted", "Info", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If

        End If

    End Sub

End Class
