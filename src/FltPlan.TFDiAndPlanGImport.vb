' Imports flight plans into the partial FltPlan class from two XML route formats, and builds
' unique route names for export. Both importers clear the current plan and load the file as an
' XmlDocument. They then resolve each listed point through FlightData lookups and append the
' results with AddOrigin, AddDestination and AddWaypoint. The TFDi importer holds the shared
' gFlightPlanLoading flag True for its whole waypoint loop, resets it in Finally, and calls
' BuildFPRoute once at the end. The PlanG importer touches neither the flag nor BuildFPRoute.
Imports System.Xml
Imports GMap.NET
Imports System.IO

Partial Public Class FltPlan

    ''' <summary>
    ''' Set only by the TFDi import; it keeps its previous value when the CruiseAlt element is
    ''' absent or not an integer, because that exception is only traced.
    ''' </summary>
    Private m_CruiseAlt As Integer

#Region "Import Flight plans"
    ''' <summary>
    ''' Procedure to import a Flight Plan from TFDi's Route XML format
    ''' </summary>
    Public Sub ImportFromTFDiFile(filePath As String)
        ' A missing file, or a wrong extension below, returns silently without clearing the
        ' current plan.
        If File.Exists(filePath) Then
            ' Only the last three characters are compared, case-insensitively, so "plan.fms" gives
            ' "fms", which becomes "FMS" and passes.
            Dim fileExtension As String = filePath.Substring(filePath.Length - 3)
            If fileExtension.ToUpper = "FMS" Then
                'Create New Flight Plan
                ClearFlightPlan()

                'Load XML file
                Dim xmlDoc As XmlDocument = New XmlDocument
                ' After a load failure the message box is shown and execution goes on with an
                ' empty document. Each Item(0) below is then Nothing, so those lookups fall into
                ' their own catches, the waypoint loop runs zero times, and BuildFPRoute still
                ' runs.
                Try
                    xmlDoc.Load(filePath)
                Catch ex As Exception
                    Trace.WriteLine("Invalid document")
                    Trace.WriteLine(ex.ToString)
                    Dim reply As DialogResult = MessageBox.Show(Me, "The file " + filePath + " cannot be loaded." + ControlChars.CrLf + "Reason: " + ex.Message, "Invalid document", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End Try

                Dim nodeList As XmlNodeList

                'Get the Cruise Altitude node
                Try
                    ' Item(0) is Nothing when no such element exists, so InnerText throws.
                    ' Non-numeric text makes Integer.Parse throw. Both cases land in the catch
                    ' below.
                    Dim cruiseAlt As String = xmlDoc.GetElementsByTagName("CruiseAlt").Item(0).InnerText
                    If Not cruiseAlt Is Nothing Then
                        m_CruiseAlt = Integer.Parse(cruiseAlt)
                    Else
                        m_CruiseAlt = 0
                    End If
                Catch ex As Exception
                    Trace.WriteLine("Missing CruiseAlt element")
                    Trace.WriteLine(ex.ToString)
                End Try

                ' Get departure and arrival airport IDs
                Try
                    ' Both airports share one Try. A missing departure element skips the arrival
                    ' as well, while a missing arrival still keeps the origin already added.
                    Dim fromAirport As String = xmlDoc.GetElementsByTagName("Airport_Departure").Item(0).InnerText
                    If Not String.IsNullOrEmpty(fromAirport) Then
                        AddOrigin(fromAirport, False)
                    End If
                    Dim toAirport As String = xmlDoc.GetElementsByTagName("Airport_Arrival").Item(0).InnerText
                    If Not String.IsNullOrEmpty(toAirport) Then
                        AddDestination(toAirport, False)
                    End If
                Catch ex As Exception
                    Trace.WriteLine("Missing Airport_Departure/Airport_Arrival element")
                    Trace.WriteLine(ex.ToString)
                End Try

                ' Now, get the linear list of routes
                nodeList = xmlDoc.GetElementsByTagName("Waypoint")
                Try
                    ' The flag stays True while waypoints are appended and is reset in Finally
                    ' even on error. An exception stops the loop, so waypoints before the failing
                    ' node remain in the plan and later ones are dropped.
                    gFlightPlanLoading = True
                    For Each singleNode As XmlNode In nodeList
                        ' A node without a Type attribute makes Attributes("Type") Nothing, which
                        ' throws and ends the whole loop.
                        Dim typeAttribute As String = singleNode.Attributes("Type").Value
                        ' The fix is matched by identifier and nearest position, so the file's
                        ' coordinates choose between fixes sharing a name. Unmatched fixes are
                        ' skipped.
                        If typeAttribute = "INT_FIX" Then
                            Dim namedFixId As String = singleNode.Attributes("Identifier").Value
                            Dim latNode As String = singleNode.Attributes("Lat").Value
                            Dim lonNode As String = singleNode.Attributes("Lon").Value
                            Dim fixPos As GeoPoint = New GeoPoint(CSng(latNode), CSng(lonNode))
                            Dim aFix As NavFix = FlightData.GetNearestNavFix(namedFixId, fixPos)
                            If Not aFix Is Nothing Then
                                'Create FP Wpt
                                Dim newWpt As FPWpt = New FPWpt(aFix)

                                'Check if has via
                                If singleNode.Attributes("ViaAirway") IsNot Nothing Then
                                    ' The airway named in the file is stored as Via and its object
                                    ' is looked up as Owner. Fixes without the attribute are
                                    ' joined direct.
                                    newWpt.Via = singleNode.Attributes("ViaAirway").Value
                                    newWpt.Owner = FlightData.GetAirway(newWpt.Via)
                                Else
                                    newWpt.Via = "DCT"
                                End If

                                Me.AddWaypoint(newWpt)
                            End If
                        ElseIf typeAttribute <> "USER_WPT" Then
                            Dim namedFixId As String = singleNode.Attributes("Identifier").Value
                            Dim latNode As String = singleNode.Attributes("Lat").Value
                            Dim lonNode As String = singleNode.Attributes("Lon").Value
                            Dim fixPos As GeoPoint = New GeoPoint(CSng(latNode), CSng(lonNode))
                            If typeAttribute = "Airport" Then
                                ' Airports are looked up by identifier only; fixPos is not used
                                ' here.
                                Dim aAirport As Airport = FlightData.GetAirport(namedFixId, True, True)
                                If Not aAirport Is Nothing Then
                                    Dim newWpt As FPWpt = New FPWpt(aAirport)
                                    newWpt.Via = "DCT"
                                    AddWaypoint(newWpt)
                                End If
                            ElseIf typeAttribute = "NDB" OrElse typeAttribute = "NAVAID" Then
                                ' NDB and NAVAID share one lookup through GetNearestNavFix.
                                Dim aVOR As NavFix = FlightData.GetNearestNavFix(namedFixId, fixPos)
                                If Not aVOR Is Nothing Then
                                    Dim newWpt As FPWpt = New FPWpt(aVOR)
                                    newWpt.Via = "DCT"
                                    AddWaypoint(newWpt)
                                End If
                            ElseIf typeAttribute = "USER WAYPOINT" Then
                                ' Built straight from the file's identifier and coordinates, with
                                ' no database lookup.
                                Dim newWpt As New FPWpt With {
                                    .Identifier = namedFixId,
                                    .Name = "User Waypoint",
                                    .Position = fixPos
                                }
                                newWpt.Via = "DCT"
                                AddWaypoint(newWpt)
                            End If
                        End If
                    Next
                Catch ex As Exception
                    Trace.WriteLine("Error loading the flight plan waypoints")
                    Trace.WriteLine(ex.ToString)
                Finally
                    gFlightPlanLoading = False
                End Try
                ' Runs once after the loop, whether or not the loop ended early.
                BuildFPRoute(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Procedure to import a Flight Plan from PlanG saved flight plan format (File *.pln)
    ''' </summary>
    Public Sub ImportFromPlanGFile(filePath As String)
        If File.Exists(filePath) Then
            Dim fileExtension As String = filePath.Substring(filePath.Length - 3)
            If fileExtension.ToUpper = "PLN" Then
                'Create New Flight Plan
                ClearFlightPlan()

                'Load XML file
                Dim xmlDoc As XmlDocument = New XmlDocument
                ' No Try here, so a load error propagates to the caller after the plan has already
                ' been cleared.
                xmlDoc.Load(filePath)

                ' These lists are read in parallel: item i of each child-tag list is taken to
                ' belong to the i-th Waypoint. If a child is missing, the lists misalign, and an
                ' index past a list's end yields Nothing, whose InnerText throws.
                Dim waypointNodes As XmlNodeList = xmlDoc.GetElementsByTagName("Waypoint")
                Dim waypointNamesNodes As XmlNodeList = xmlDoc.GetElementsByTagName("ICAOIdent")
                Dim waypointAltitudeNodes As XmlNodeList = xmlDoc.GetElementsByTagName("WptAlt")

                Dim waypointLatNodes As XmlNodeList = xmlDoc.GetElementsByTagName("Lat")
                Dim waypointLonNodes As XmlNodeList = xmlDoc.GetElementsByTagName("Lon")
                Dim waypointCommentNodes As XmlNodeList = xmlDoc.GetElementsByTagName("Comment")

                Dim cptWpt As Integer

                For cptWpt = 0 To waypointNodes.Count - 1
                    Dim wptName As String = waypointNamesNodes.Item(cptWpt).InnerText
                    ' Val returns 0 for empty or non-numeric text, which the endpoint branches
                    ' treat as no altitude.
                    Dim wptAlt As Double = Val(waypointAltitudeNodes.Item(cptWpt).InnerText)

                    ' The Waypoint element's text is its type; with no Case Else, any other type
                    ' adds nothing.
                    Select Case waypointNodes.Item(cptWpt).InnerText
                        Case "Airport"
                            ' An airport at the first index becomes the origin and one at the last
                            ' index becomes the destination. Airports elsewhere fall through to
                            ' the plain waypoint code below, as does a first entry that is not an
                            ' airport.
                            If cptWpt = 0 Then
                                'Departure
                                AddOrigin(wptName, False)
                                If wptAlt > 0 Then
                                    ' Route(0) is taken to be the origin just added.
                                    Dim newFPWpt As FPWpt = Me.Route(0)
                                    If Not newFPWpt Is Nothing Then
                                        newFPWpt.TargetAltitude = CInt(wptAlt)
                                    End If
                                End If
                                ' Exit Select keeps the endpoint airport from also being added as
                                ' an intermediate waypoint.
                                Exit Select
                            ElseIf cptWpt = waypointNodes.Count - 1 Then
                                'Arrival
                                AddDestination(wptName, False)
                                If wptAlt > 0 Then
                                    Dim newFPWpt As FPWpt = Me.Route(Me.Route.Count - 1)
                                    If Not newFPWpt Is Nothing Then
                                        newFPWpt.TargetAltitude = CInt(wptAlt)
                                    End If
                                End If
                                Exit Select
                            End If

                            ' Intermediate airports always get TargetAltitude, even 0, unlike the
                            ' endpoints.
                            Dim apt As Airport = FlightData.GetAirport(wptName, True, True)
                            If Not apt Is Nothing Then
                                Dim newFPWpt As FPWpt = AddWaypoint(apt)
                                If Not newFPWpt Is Nothing Then
                                    newFPWpt.TargetAltitude = CInt(wptAlt)
                                End If
                            End If

                        Case "IntersectionAirway", "Intersection"
                            Dim wptPos As New GeoPoint With {
                                .Latitude = CSng(waypointLatNodes.Item(cptWpt).InnerText),
                                .Longitude = CSng(waypointLonNodes.Item(cptWpt).InnerText)
                                }
                            Dim waypVOR As VOR = FlightData.GetNearestVOR(wptName, wptPos)

                            Dim wptFreq As String = waypointCommentNodes.Item(cptWpt).InnerText
                            ' Frequency is the text between "(" and the next space: "ABC (112.30
                            ' X)" gives "112.30". Without "(" or a later space it becomes "0", and
                            ' any other non-numeric result makes CSng throw.
                            If wptFreq.IndexOf("(") >= 0 AndAlso wptFreq.IndexOf(" ", wptFreq.IndexOf("(")) >= 0 Then
                                wptFreq = wptFreq.Substring(wptFreq.IndexOf("(") + 1)
                                wptFreq = wptFreq.Substring(0, wptFreq.IndexOf(" "))
                            Else
                                wptFreq = "0"
                            End If

                            Dim wptComment As String = waypointCommentNodes.Item(cptWpt).InnerText
                            ' The name is the text before "(" minus one character. In "ABC (112.30
                            ' X)", "(" is at index 4, giving "ABC". A "(" at index 0 leaves the
                            ' text unchanged.
                            If wptComment.IndexOf("(") > 0 Then
                                wptComment = wptComment.Substring(0, wptComment.IndexOf("(") - 1)
                            End If

                            ' With no match, or one more than 0.5 DistanceTo units away, a VOR is
                            ' built from the file's data. It keeps the MagVar of a distant match
                            ' when one exists.
                            If waypVOR Is Nothing OrElse (Not waypVOR Is Nothing AndAlso wptPos.DistanceTo(waypVOR.Position) > 0.5) Then
                                waypVOR = New VOR() With {
                                    .Identifier = wptName,
                                    .Name = wptComment,
                                    .Frequency = CSng(wptFreq),
                                    .Type = VORILSType.VOR_LOW,
                                    .Position = wptPos,
                                    .MagVar = If(waypVOR IsNot Nothing, waypVOR.MagVar, Nothing)
                                }
                            End If

                            ' AddWaypoint may return Nothing, so the altitude is set only on a
                            ' waypoint actually added.
                            Dim newFPWpt As FPWpt = AddWaypoint(waypVOR)
                            If Not newFPWpt Is Nothing Then
                                newFPWpt.TargetAltitude = CInt(wptAlt)
                            End If

                        Case "NDB"
                            Dim wptPos As New GeoPoint With {
                                .Latitude = CSng(waypointLatNodes.Item(cptWpt).InnerText),
                                .Longitude = CSng(waypointLonNodes.Item(cptWpt).InnerText)
                                }
                            ' Unlike intersections and user points, an NDB not found in the data
                            ' is dropped rather than built from the file.
                            Dim waypNDB As NDB = FlightData.GetNearestNDB(wptName, wptPos)

                            If Not waypNDB Is Nothing Then
                                'now add it to the flight plan
                                Dim newFPWpt As FPWpt = AddWaypoint(waypNDB)
                                If Not newFPWpt Is Nothing Then
                                    newFPWpt.TargetAltitude = CInt(wptAlt)
                                End If
                            End If

                        Case "User"
                            Dim wptPos As New GeoPoint With {
                                .Latitude = CSng(waypointLatNodes.Item(cptWpt).InnerText),
                                .Longitude = CSng(waypointLonNodes.Item(cptWpt).InnerText)
                                }
                            Dim waypUserPoint As NavFix = FlightData.GetNearestNavFix(wptName, wptPos)

                            ' Same fallback as intersections, producing a Named NavFix from the
                            ' file's identifier and position.
                            If waypUserPoint Is Nothing OrElse (Not waypUserPoint Is Nothing AndAlso wptPos.DistanceTo(waypUserPoint.Position) > 0.5) Then
                                waypUserPoint = New NavFix() With {
                                    .Identifier = wptName,
                                    .Type = NavFixType.Named,
                                    .Position = wptPos,
                                    .MagVar = If(waypUserPoint IsNot Nothing, waypUserPoint.MagVar, Nothing)
                                }
                            End If

                            Dim newFPWpt As FPWpt = AddWaypoint(waypUserPoint)
                            If Not newFPWpt Is Nothing Then
                                newFPWpt.TargetAltitude = CInt(wptAlt)
                            End If

                    End Select
                Next
            End If
        End If
    End Sub

#End Region

#Region "Export Flight plans"

    ''' <summary>
    ''' Appends a two-digit counter to an eight-character base, filling the first gap in the
    ''' existing numbering. Every name in routeNames must be at least eight characters long, or
    ''' Substring(8) throws. Example with base "FLTROUTE": for ["FLTROUTE02"], cpt 1 sees Val("02")
    ''' &gt; 0 and finds "FLTROUTE01" free, giving "FLTROUTE01". For ["FLTROUTE01","FLTROUTE02"],
    ''' both checks hit taken names, the loop ends with parseCounter 2, and the block below returns
    ''' "FLTROUTE03".
    ''' </summary>
    Private Function IncrementNewRouteName(newName As String, routeNames As List(Of String)) As String
        Dim parseCounter As Integer = 0
        If routeNames.Count > 0 Then
            ' Sorts the caller's list in place.
            routeNames.Sort()
            For cpt As Integer = 1 To routeNames.Count
                ' A suffix of "00" or non-numeric text gives 0, so that position is counted but
                ' not tried as a gap.
                If Val(routeNames(cpt - 1).Substring(8)) > 0 Then
                    ' PadLeft gives "01" for 1 and leaves "10" as it is.
                    If Not routeNames.Contains(newName & cpt.ToString().PadLeft(2, "0"c)) Then
                        newName = newName & cpt.ToString().PadLeft(2, "0"c)
                        Exit For
                    End If
                End If
                parseCounter += 1
            Next
        End If
        ' The name is still 8 characters only when nothing was appended in the loop, so
        ' parseCounter (the number of names scanned) is used, raised until the name is not taken.
        ' An empty list gives suffix 00. Counts of 100 or more give three digits.
        If newName.Length = 8 Then
            Do While routeNames.Contains(newName & parseCounter.ToString().PadLeft(2, "0"c))
                parseCounter += 1
            Loop
            newName = newName & parseCounter.ToString().PadLeft(2, "0"c)
        End If
        ' A base not eight characters long that got nothing appended in the loop is returned
        ' unchanged.
        Return newName
    End Function

#End Region

End Class
