' Copies, saves and loads flight plans, and imports text route strings. Clone copies a plan
' through XML: SerializeAToMS packs it into a SerializableFltPlan written to the tFltPlnMS stream,
' DeserializeFromMS rewinds and reads that stream, and RestoreFromXMLString fills a plan from the
' XML, looks the airports up again by ICAO code and rebuilds the route with BuildFPRoute. Load
' runs the same restore on a file. CloneDirectFPL instead copies members one at a time and drops
' "Start" and DIRECT waypoints. ImportPFPXFltPlan turns a dash-separated route line into waypoints
' appended to ActiveRouteWpts, and the lat/long helpers convert between coordinate codes and
' degrees.
Imports System.IO

Partial Public Class FltPlan
    Private mDepartureAirport As Airport
    Private mDestinationAirport As Airport

    Private mActiveSIDPlan As SIDPlan
    Private mActiveSTARPlan As STARPlan
    Private mActiveApproachPlan As ApproachPlan

    ''' <summary>
    ''' CloneDirectFPL writes these fields directly rather than through their properties, and Load
    ''' also rewrites mCruiseAltitude.
    ''' </summary>
    Private mPlanGrndSpeed As Single
    Private mPlanETE As TimeSpan
    Private mPlanDistance As Single
    Private mCruiseAltitude As Integer

    Private mDescentRate As Integer

    ''' <summary>
    ''' Builds a copy member by member instead of through XML. CloningFlightPlan stays True from
    ''' here until just before the return, so it is set during the property setters and the optional
    ''' Validate run. The airports and ActiveRouteWpts are assigned as they are, while each sub-plan
    ''' that is present goes through its Clone.
    ''' </summary>
    Public Function CloneDirectFPL(Optional Validate As Boolean = True) As FltPlan
        Dim tRet As New FltPlan
        tRet.CloneID = Me.CloneID
        tRet.CloningFlightPlan = True
        tRet.Name = Me.Name
        tRet.Description = Me.Description
        tRet.Type = Me.Type
        tRet.DestinationAirport = Me.DestinationAirport
        tRet.DestinationAirportICAOCode = Me.DestinationAirportICAOCode
        tRet.DepartureAirport = Me.DepartureAirport
        tRet.DepartureAirportICAOCode = Me.DepartureAirportICAOCode
        tRet.AircraftCallSign = Me.AircraftCallSign
        tRet.mPlanGrndSpeed = Me.PlanGrndSpeed
        tRet.mPlanDistance = Me.PlanDistance
        ' TotalSeconds becomes a whole number of seconds, so fractions are lost; a 90.6 s ETE
        ' becomes 91 s.
        tRet.mPlanETE = New TimeSpan(0, 0, Me.PlanETE.TotalSeconds)

        ' Only waypoints that are neither the "Start" entry nor reached DIRECT are kept, and the
        ' same FPWpt objects go into the new Route. For example, Start, A (DIRECT), B (airway), C
        ' (airway) gives B, C.
        For Each tFPWpt As FPWpt In Me.Route
            If tFPWpt.Identifier <> "Start" AndAlso
             tFPWpt.Via <> "DIRECT" Then

                tRet.Route.Add(tFPWpt)

            End If
        Next

        tRet.mCruiseAltitude = Me.CruiseAltitude
        tRet.mDescentRate = Me.DescentRate
        tRet.Status = Me.Status

        ' A sub-plan that is Nothing here leaves the copy's at its default.
        If Not Me.ActiveSIDPlan Is Nothing Then
            tRet.CSIDPlan = Me.ActiveSIDPlan.Clone
        End If
        If Not Me.ActiveRouteWpts Is Nothing Then
            tRet.ActiveRouteWpts = Me.ActiveRouteWpts
        End If
        If Not Me.ActiveSTARPlan Is Nothing Then
            tRet.p_ActiveSTARPlan = Me.ActiveSTARPlan.Clone
        End If
        If Not Me.ActiveApproachPlan Is Nothing Then
            tRet.p_ActiveApproachPlan = Me.ActiveApproachPlan.Clone
        End If

        ' Validation runs before the flag is cleared, so it still sees the plan as being cloned.
        If Validate Then tRet.Validate(True, 0, False)

        tRet.CloningFlightPlan = False
        Return tRet
    End Function

    ''' <summary>
    ''' Deep copy by XML round trip: the plan is written to a stream, a fresh FltPlan restores
    ''' itself from it, and only CloneID is copied across by hand. The copy comes back with Status
    ''' Loaded and its Passed flags kept. Any failure, including an exception, yields Nothing rather
    ''' than a partial plan.
    ''' </summary>
    Public Function Clone(Optional Validate As Boolean = True) As FltPlan

        Try
            Dim tRet As New FltPlan

            Dim tMS As System.IO.MemoryStream = SerializeAToMS()
            If tMS IsNot Nothing Then
                If tRet.DeserializeFromMS(tMS) Then
                    tRet.CloneID = Me.CloneID
                    Return tRet
                Else
                    Return Nothing
                End If

            Else
                Return Nothing
            End If

        Catch ex As Exception
            Trace.WriteLine("        FltPlan.Clone exception:")
            Trace.WriteLine(ex.ToString)

            Return Nothing
        Finally
            ' SerializeAToMS leaves its stream in tFltPlnMS, so the copy's source stream is
            ' released here on every path where one was made.
            Me.tFltPlnMS?.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Packs the plan into a SerializableFltPlan and writes it as XML to a new MemoryStream. The
    ''' stream is both returned and kept in tFltPlnMS, which is how Clone disposes of it. Airports
    ''' are saved only as ICAO codes and the SID, STAR and approach plans through their Serialized
    ''' members. Returns Nothing if writing throws.
    ''' </summary>
    Public Function SerializeAToMS() As MemoryStream
        Dim tNewSer As New SerializableFltPlan

        If Not Me.ActiveSIDPlan Is Nothing Then
            tNewSer.SerializedSIDPlan = Me.ActiveSIDPlan.Serialized
        End If
        If Not Me.ActiveSTARPlan Is Nothing Then
            tNewSer.SerializedSTARPlan = Me.ActiveSTARPlan.Serialized
        End If
        If Not Me.ActiveApproachPlan Is Nothing Then
            tNewSer.SerializedAPPRPlan = Me.ActiveApproachPlan.Serialized
        End If

        If Me.DepartureAirport IsNot Nothing Then
            ' Only the code is stored; when an airport is Nothing, its code field keeps the
            ' SerializableFltPlan default.
            tNewSer.DepartureAirportICAOCode = Me.DepartureAirport.ICAO_Code
        End If
        If Me.DestinationAirport IsNot Nothing Then
            tNewSer.DestinationAirportICAOCode = Me.DestinationAirport.ICAO_Code
        End If

        tNewSer.CruiseAltitude = Me.CruiseAltitude
        tNewSer.DescentRate = Me.DescentRate

        tNewSer.TODDistance = Me.TODDistance
        tNewSer.PlanETESeconds = Me.PlanETE.TotalSeconds
        tNewSer.AircraftCallSign = Me.AircraftCallSign
        tNewSer.PlanGrndSpeed = Me.PlanGrndSpeed
        tNewSer.PlanDistance = Me.PlanDistance

        tNewSer.Name = Me.Name
        tNewSer.Description = Me.Description
        tNewSer.Type = Me.Type
        tNewSer.VectorStartLeadSeconds = Me.VectorStartLeadSeconds
        tNewSer.VectorStartWpt = Me.VectorStartWpt
        ' ApprStartWpt is saved under the ApprHeadingWpt name, and RestoreFromXMLString maps it
        ' back the same way, so the two must change together.
        tNewSer.ApprHeadingWpt = Me.ApprStartWpt

        tNewSer.ActiveRouteWpts = Me.ActiveRouteWpts.ToList
        ' Waypoints whose identifier contains "Start" are left out of the saved route (a copy, so
        ' the plan's own active waypoints keep them).
        tNewSer.ActiveRouteWpts.RemoveAll(Function(f) f.Identifier.Contains("Start"))

        Try
            tFltPlnMS = New MemoryStream()
            Dim writer As New IO.StreamWriter(tFltPlnMS)
            Dim ser As New System.Xml.Serialization.XmlSerializer(GetType(SerializableFltPlan))
            ser.Serialize(writer, tNewSer)

            ' The stream position is left at the end of the written XML.
            Return tFltPlnMS
        Catch ex As Exception
            Trace.WriteLine("        FltPlan.SerializeAToMS exception:")
            Trace.WriteLine(ex.ToString)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reads the whole stream as text from the start and restores this plan from it without
    ''' clearing Passed flags, so a clone keeps its source's progress. Returns True only when the
    ''' restore ends without an exception. On False, this plan may already be partly overwritten.
    ''' </summary>
    Public Function DeserializeFromMS(MS As MemoryStream) As Boolean

        Try
            ' Needed because the writer leaves the position at the end, where ReadToEnd would give
            ' an empty string and the restore would change nothing.
            MS.Position = 0

            Dim tStreamReader As New IO.StreamReader(MS)
            Dim XMLText As String = tStreamReader.ReadToEnd()

            Me.RestoreFromXMLString(XMLText, False)

            Return True

        Catch ex As Exception
            Trace.WriteLine("        FltPlan.DeserializeFromMS exception:")
            Trace.WriteLine(ex.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Replaces this plan's contents with those of a SerializableFltPlan parsed from msg. An empty
    ''' string returns at once. Malformed XML throws from Deserialize before any member is touched,
    ''' and the callers catch that. After the plain values, the airports are looked up by code, the
    ''' serialized sub-plans are deserialized and adopted, and the route is rebuilt. Status always
    ''' becomes Loaded.
    ''' </summary>
    Public Sub RestoreFromXMLString(msg As String, ClearPassedValue As Boolean)
        If msg.Length = 0 Then Exit Sub
        Dim mySerializer As New System.Xml.Serialization.XmlSerializer(GetType(SerializableFltPlan))
        ' Text before the root element is not valid XML, so a leading "ï" is cut off before
        ' parsing.
        If msg(0) = "ï" Then
            msg = msg.Substring(1)
        End If
        msg = modP2ADataGlobal.ScrubXMLString(msg)
        Dim XMLStringReader As New IO.StringReader(msg)

        ' CheckCharacters False makes the reader accept characters outside the XML character range
        ' instead of throwing on them.
        Dim XMLSettings = New Xml.XmlReaderSettings With {.CheckCharacters = False}
        Dim reader As Xml.XmlReader = Xml.XmlReader.Create(XMLStringReader, XMLSettings)
        Dim tDeserialized As SerializableFltPlan = DirectCast(mySerializer.Deserialize(reader), SerializableFltPlan)

        XMLStringReader.Close()


        'copy all of the data into myself
        Me.Name = tDeserialized.Name
        Me.Description = tDeserialized.Description
        Me.Type = tDeserialized.Type
        Me.Status = FlightPlanStatus.Loaded
        Me.AircraftCallSign = tDeserialized.AircraftCallSign
        Me.PlanGrndSpeed = tDeserialized.PlanGrndSpeed
        Me.PlanDistance = tDeserialized.PlanDistance
        Me.PlanETE = New TimeSpan(0, 0, tDeserialized.PlanETESeconds)

        ' Stored in the field CruiseAltitude reads (p_CruiseAltitude), without the setter's adjustments.
        Me.p_CruiseAltitude = tDeserialized.CruiseAltitude
        ' The descent rate likewise goes to cDescentRate rather than through DescentRate.
        Me.cDescentRate = tDeserialized.DescentRate

        Me.VectorStartWpt = tDeserialized.VectorStartWpt
        Me.ApprStartWpt = tDeserialized.ApprHeadingWpt
        Me.VectorStartLeadSeconds = tDeserialized.VectorStartLeadSeconds


        Me.DepartureAirportICAOCode = tDeserialized.DepartureAirportICAOCode
        ' Airport objects are not serialized, so they are looked up again through FlightData by
        ' code, with the same flags ImportPFPXFltPlan uses.
        Me.DepartureAirport = FlightData.GetAirport(Me.DepartureAirportICAOCode, True, True)

        Me.DestinationAirportICAOCode = tDeserialized.DestinationAirportICAOCode
        Me.DestinationAirport = FlightData.GetAirport(Me.DestinationAirportICAOCode, True, True)

        If Not tDeserialized.SerializedSIDPlan Is Nothing Then
            ' Each sub-plan runs its own Deserialize before it is installed, and that object
            ' itself becomes the active plan. A plan absent from the XML leaves the current one in
            ' place.
            tDeserialized.SerializedSIDPlan.Deserialize()
            Me.CSIDPlan = tDeserialized.SerializedSIDPlan
        End If
        If Not tDeserialized.SerializedSTARPlan Is Nothing Then
            tDeserialized.SerializedSTARPlan.Deserialize()
            Me.p_ActiveSTARPlan = tDeserialized.SerializedSTARPlan
        End If
        If Not tDeserialized.SerializedAPPRPlan Is Nothing Then
            tDeserialized.SerializedAPPRPlan.Deserialize()
            Me.p_ActiveApproachPlan = tDeserialized.SerializedAPPRPlan
        End If

        ' BuildFPRoute runs only after the waypoints and sub-plans are set, and the Passed reset
        ' below walks the Route it produces.
        Me.ActiveRouteWpts = tDeserialized.ActiveRouteWpts
        Me.BuildFPRoute(False)

        ' Load passes True, so a plan opened from disk starts with no waypoint marked as passed.
        ' DeserializeFromMS passes False.
        If ClearPassedValue Then
            For Each tFPwpt In Me.Route
                tFPwpt.Passed = False
            Next
        End If

    End Sub

    ''' <summary>
    ''' Restores the plan from an XML file. A missing file is ignored silently. Read or parse errors
    ''' are logged and shown in a message box, and they leave the plan as far as the restore got.
    ''' gFlightPlanLoading is True only while the file is being read and restored, and it is cleared
    ''' on every path. Afterwards, a positive cruise altitude is adjusted for the route bearing.
    ''' </summary>
    Public Sub Load(FilePath As String)
        If System.IO.File.Exists(FilePath) Then
            gFlightPlanLoading = True
            ' FileShare.ReadWrite lets the file be opened even while another process has it open
            ' for writing.
            Dim tMS As New IO.FileStream(FilePath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
            Dim tStreamReader As New IO.StreamReader(tMS)
            Try
                Me.RestoreFromXMLString(tStreamReader.ReadToEnd, True)

                gFlightPlanLoading = False

                ' BuildFPRoute runs again here with gFlightPlanLoading cleared, although
                ' RestoreFromXMLString already called it while the flag was set.
                Me.BuildFPRoute(False)

            Catch ex As Exception
                Trace.WriteLine("        FltPlan.Load exception:")
                Trace.WriteLine(ex.ToString)
                Dim tRes As Windows.Forms.DialogResult =
                    Windows.Forms.MessageBox.Show("Error Loading Flight Plan" & vbCrLf & ex.ToString, "File Error",
                                                   Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error,
                                                   Windows.Forms.MessageBoxDefaultButton.Button1)
            Finally
                gFlightPlanLoading = False
                tStreamReader.Close()
                tStreamReader.Dispose()
            End Try
            gFlightPlanLoading = False

            ' When gIgnoreBearingBasedAltitudes is not set and RouteBearing converts to True,
            ' CalculateBearingBasedAltitude recomputes the cruise altitude from the larger of
            ' mCruiseAltitude and MinimumSafeAltitude, with the VFR flag taken from the plan type.
            ' For example, a cruise of 3000 under a safe altitude of 4500 is based on 4500.
            If Me.CruiseAltitude > 0 Then
                If Not gIgnoreBearingBasedAltitudes Then
                    If Me.RouteBearing Then
                        If Me.mCruiseAltitude > Me.MinimumSafeAltitude Then
                            Me.mCruiseAltitude = CalculateBearingBasedAltitude(Me.mCruiseAltitude, Me.RouteBearing, Me.Type = FlightPlanType.VFR, True)
                        Else
                            Me.mCruiseAltitude = CalculateBearingBasedAltitude(Me.MinimumSafeAltitude, Me.RouteBearing, Me.Type = FlightPlanType.VFR, True)
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Parses the first line of Text as departure, optional SID, fixes and airways, optional STAR
    ''' and destination. The resulting waypoints are appended to ActiveRouteWpts, which is not
    ''' cleared first. An airway name is held in tViaStr and applied to the next waypoint found.
    ''' Returns False on any exception, such as a line with fewer than two tokens.
    ''' </summary>
    Public Function ImportPFPXFltPlan(Text As String) As Boolean

        Try

            Dim tSR As New IO.StringReader(Text)
            Dim tFP As String = tSR.ReadLine
            ' "(@@)" also counts as a separator, and empty pieces are dropped, so
            ' "AAAA--FIX(@@)BBBB" splits into AAAA, FIX and BBBB.
            tFP = tFP.Replace("(@@)", "-")
            Dim tWptList As List(Of String) = tFP.Split({"-"}, StringSplitOptions.RemoveEmptyEntries).ToList

            DepartureAirportICAOCode = tWptList.Item(0).ToUpper
            DepartureAirport = FlightData.GetAirport(DepartureAirportICAOCode, True, True)
            DestinationAirportICAOCode = tWptList.Last.ToUpper
            DestinationAirport = FlightData.GetAirport(DestinationAirportICAOCode, True, True)

            ' The second token is dropped only when it names a SID of the departure airport;
            ' otherwise it is handled as a fix or airway.
            Dim tSID As SID = FlightData.GetSID(tWptList.Item(1), DepartureAirport)
            If tSID IsNot Nothing Then
                tWptList.RemoveAt(1)
            End If

            ' The token before the destination is dropped as a STAR name only if no nav fix of
            ' that name is found near the destination, so a STAR named like a fix stays as a
            ' waypoint.
            Dim tSTAR As STAR = FlightData.GetSTAR(tWptList.Item(tWptList.Count - 2), DestinationAirport)
            If tSTAR IsNot Nothing Then
                Dim tSearchFController = FlightData.GetNearestNavFix(tWptList.Item(tWptList.Count - 2).Trim.ToUpper, DestinationAirport.Position)

                If tSearchFController Is Nothing Then
                    tWptList.RemoveAt(tWptList.Count - 2)

                End If

            End If

            Dim tViaStr As String = Nothing
            ' Tokens 1 to Count-2 lie between the airports. The code advances i inside the loop to
            ' use up extra tokens, and the check below stops the loop once i passes the last of
            ' them.
            For i = 1 To tWptList.Count - 2
                Dim nWpt As FPWpt
                ' A token longer than seven characters is passed over, and the following token is
                ' handled in this pass instead; a skip that reaches the destination ends the loop.
                If tWptList.Item(i).Length() > 7 Then
                    i += 1
                End If
                If tWptList.Item(i).Trim.ToUpper = "DCT" Then
                    i += 1
                End If
                If i > tWptList.Count - 2 Then Exit For
                nWpt = Nothing

                Dim tGeoPoint As GeoPoint
                ' Each fix name is resolved to the instance nearest the last added waypoint, or
                ' nearest the departure airport for the first one.
                If Me.ActiveRouteWpts.Count > 0 Then
                    tGeoPoint = Me.ActiveRouteWpts.Last.Position
                Else
                    tGeoPoint = Me.DepartureAirport.Position
                End If

                Dim ntNavFix As NavFix = FlightData.GetNearestNavFix(tWptList.Item(i), tGeoPoint)
                If ntNavFix IsNot Nothing Then
                    ' A found fix is accepted when the value tGeoPoint gives for its position is
                    ' under 500, when it follows a SID/STAR marker token, or when it is under 3000
                    ' with an airway pending. Otherwise nothing is added and any pending airway
                    ' waits for the next token.
                    If tGeoPoint(ntNavFix.Position) < 500 OrElse
                         {"SIDWP", "SIDINT", "SIDEXT", "STARWP"}.Contains(tViaStr) OrElse
                         (tGeoPoint(ntNavFix.Position) < 3000 AndAlso tViaStr IsNot Nothing) Then
                        nWpt = New FPWpt(ntNavFix)
                    End If
                Else
                    ' A marker token followed by a seven-character code such as 50N030W uses up
                    ' both tokens and yields a point from ParseStandardNANWPT.
                    If {"SIDWP", "SIDINT", "SIDEXT", "STARWP"}.Contains(tWptList.Item(i)) Then
                        'this waypoint specify a user-fix to get onto a SID
                        If (tWptList.Item(i + 1).Length = 7) Then
                            i += 1
                            nWpt = ParseStandardNANWPT(tWptList.Item(i))
                            GoTo Finish
                        End If
                    End If

                    ' Tokens of seven or more characters are read as coordinates by
                    ' ParseLatLongFPWPT.
                    If tWptList.Item(i).Length >= 7 Then
                        nWpt = ParseLatLongFPWPT(tWptList.Item(i))
                    Else
                        ' A five-character numeric code such as 5040N becomes a waypoint at whole
                        ' degrees. If no nav fix already carries the built identifier, "E" is
                        ' appended to it.
                        If tWptList.Item(i).Length = 5 Then
                            If IsNumeric(tWptList.Item(i).Replace("N", "").Replace("S", "").Replace("E", "").Replace("W", "")) Then

                                Dim tLatLonStr As String = tWptList.Item(i)
                                Dim tLatLon As GeoPoint = ParseLatLong(tLatLonStr)

                                If tLatLon Is Nothing Then
                                    GoTo Finish
                                End If
                                nWpt = BuildLatLongFPWPT(CInt(tLatLon.Latitude.Value), CInt(tLatLon.Longitude.Value))
                                If FlightData.GetNavFix(nWpt.Identifier, "") IsNot Nothing Then
                                    GoTo Finish
                                End If
                                nWpt.Identifier &= "E"
                                GoTo Finish
                            End If
                        End If
                        ' Any other unresolved token, including a marker without a seven-character
                        ' code after it, becomes the airway or marker for the next waypoint.
                        tViaStr = tWptList.Item(i)

                    End If
                End If

Finish:
                ' nWpt is Nothing here when the token only set tViaStr or a fix was rejected, and
                ' then nothing is added.
                If nWpt IsNot Nothing Then
                    If tViaStr IsNot Nothing Then
                        nWpt.Via = tViaStr
                        If nWpt.Via = "DCT" Then
                            nWpt.Via = "DIRECT"
                        Else
                            ' For a named airway, the segment from the previous waypoint to this
                            ' one is looked up and added with AddAirway. A failed lookup is
                            ' logged, and the waypoint is still added with the airway name as Via.
                            If Me.ActiveRouteWpts.Count > 0 Then
                                Dim tLastWpt As FPWpt = Me.ActiveRouteWpts.Last
                                If tLastWpt IsNot Nothing Then
                                    Try
                                        Dim cav As Airway = FlightData.GetAirway(nWpt.Via, tLastWpt.Identifier, nWpt.Identifier)
                                        If cav IsNot Nothing Then
                                            AddAirway(tLastWpt.Fix, nWpt.Fix, cav)
                                        End If

                                    Catch ex As Exception
                                        'couldn't load airway for displaying - use direct
                                        Trace.WriteLine("        fltplan.ImportPFPXFltPlan exception:")
                                        Trace.WriteLine(ex.ToString)

                                    End Try
                                End If
                            End If
                        End If
                        ' Clearing here makes an airway name apply to exactly one following
                        ' waypoint.
                        tViaStr = Nothing
                    End If
                    If Me.ActiveRouteWpts.Count > 0 Then
                        If Me.ActiveRouteWpts.Last.Identifier = nWpt.Identifier Then
                            'same waypoint following it - do NOT add the same waypoint to the WPT list - this creates loops
                            Continue For
                        End If
                    End If
                    Me.ActiveRouteWpts.Add(nWpt)

                End If

            Next

            Dim tbef As Integer = Me.ActiveRouteWpts.Count
            Dim tbefcpy As New List(Of FPWpt)
            tbefcpy.AddRange(Me.ActiveRouteWpts)
            ' The route is built once, from all the accumulated waypoints.
            BuildFPRoute(False)

            ImportPFPXFltPlan = True

        Catch ex As Exception
            Trace.WriteLine("        fltplan.ImportPFPXFltPlan exception:")
            Trace.WriteLine(ex.ToString)
            ImportPFPXFltPlan = False

        End Try

    End Function
    ''' <summary>
    ''' Reads a seven-character code as two latitude digits, N or S, three longitude digits, then E
    ''' or W, in whole degrees; "50N030W" gives 50, -30. A nav fix at exactly that point is used if
    ''' FlightData has one; otherwise it builds a user-defined waypoint named after the code.
    ''' Non-digits where digits belong make CInt throw.
    ''' </summary>
    Private Function ParseStandardNANWPT(str As String) As FPWpt
        Dim tLatStr As String = str.Substring(0, 2)
        Dim tLatInt As Integer
        tLatInt = CInt(tLatStr)
        If Val(tLatInt) = 0 Then
            tLatInt = 0
        ElseIf tLatInt = 90 Then
            tLatInt = 90
        End If
        ' Any letter other than "S" at index 2 means north, and any final letter other than "W"
        ' means east.
        If str(2) = "S" Then
            tLatInt = tLatInt * -1
        End If

        Dim tLongStr As String = str.Substring(3, 3)
        Dim tLongInt As Integer
        tLongInt = CInt(tLongStr)
        If tLongInt = 0 Then
            tLongInt = 0
        ElseIf tLongInt = 180 Then
            tLongInt = 180
        End If
        If str.Last = "W" Then
            tLongInt = tLongInt * -1
        End If

        Dim tNF As NavFix = FlightData.GetNavFix(New GeoPoint(tLatInt, tLongInt))


        Dim tRet As FPWpt
        If tNF Is Nothing Then
            tRet = New FPWpt() With {.Type = FPWaypointType.UserDefined, .Identifier = str, .Name = str}
            tRet.Position = New GeoPoint(tLatInt, tLongInt)
        Else
            tRet = New FPWpt(tNF)
        End If
        tRet.Via = "DIRECT"
        ParseStandardNANWPT = tRet

    End Function

    ''' <summary>
    ''' Formats a point as hemisphere letters and absolute degrees joined by dashes, rounded to four
    ''' decimals; 51.5, -0.12 gives "N-51.5-W-0.12". A latitude of exactly 0 is written N, but a
    ''' longitude of exactly 0 is written W.
    ''' </summary>
    Private Function BuildLatLongComponent(Point As GeoPoint) As String
        Dim tlat As String = ""
        Dim tlon As String = ""
        If Point.Latitude >= 0 Then tlat = "N" Else tlat = "S"
        If Point.Longitude > 0 Then tlon = "E" Else tlon = "W"

        BuildLatLongComponent = tlat & "-" & Math.Round(Math.Abs(Point.Latitude.Value), 4) & "-" & tlon & "-" & Math.Round(Math.Abs(Point.Longitude.Value), 4)

    End Function

    ''' <summary>
    ''' Given a five-character lat/long such as 5040N, returns GeoPoint or Nothing if improper format
    ''' </summary>
    Friend Function ParseLatLong(str As String) As GeoPoint
        ' The first two digits are latitude and the next two longitude; the letter's position
        ' gives the longitude hundreds and the letter gives the quadrant.
        Dim pos1 As String = str.Replace("N", "").Replace("S", "").Replace("E", "").Replace("W", "")
        ' Any other length returns Nothing, and a five-character string that is not numeric once
        ' its letters are removed exits with the default Nothing.
        If str.Length = 5 Then
            If IsNumeric(pos1) Then
                Dim tLat As Double = Val(pos1.Substring(0, 2))
                Dim tLon As Double = Val(pos1.Substring(2, 2))
                ' Removing index 2 leaves only digits exactly when the letter sits there, which
                ' marks a longitude of 100 or more. So "5040N" keeps 40, while "50N40" gives 140.
                If IsNumeric(str.Remove(2, 1)) Then
                    tLon += 100
                End If
                ' N means north/west, E north/east, S south/east and W south/west. For example,
                ' "5040N" returns 50, -40, and "50N40" returns 50, -140.
                Select Case True
                    Case str.Contains("W")
                        tLon *= -1
                        tLat *= -1
                    Case str.Contains("N")
                        tLon *= -1
                    Case str.Contains("S")
                        tLat *= -1
                End Select

                ParseLatLong = New GeoPoint(tLat, tLon)
            End If
            Exit Function
        End If
        ParseLatLong = Nothing
    End Function

    ''' <summary>
    ''' Does the reverse of ParseLatLong for whole degrees. The quadrant letter follows the two
    ''' longitude digits below 100, and sits between latitude and the last two longitude digits from
    ''' 100 up; 50, -40 gives "5040N". The function name doubles as the variable holding the letter.
    ''' </summary>
    Private Function BuildLatLongComponent(lat As Double, lon As Double) As String

        Dim tRet As String

        If lat >= 0 AndAlso lon >= 0 Then
            BuildLatLongComponent = "E"
        Else
            Dim tMatch As Boolean = True
            If tMatch = (lat >= 0 AndAlso lon < 0) Then
                BuildLatLongComponent = "N"
            ElseIf tMatch = (lat < 0 AndAlso lon >= 0) Then
                BuildLatLongComponent = "S"
            ElseIf tMatch = (lat < 0 AndAlso lon < 0) Then
                BuildLatLongComponent = "W"
            End If
        End If

        ' PadLeft keeps single-digit values two characters wide, so latitude 5 becomes "05".
        tRet = Math.Abs(lat).ToString.PadLeft(2, "0")
        If Math.Abs(lon) < 100 Then
            tRet &= Math.Abs(lon).ToString.PadLeft(2, "0")
            tRet &= BuildLatLongComponent
        Else
            ' Longitudes of 100 and more keep only their last two digits, the letter between
            ' marks the hundred (50, -120 gives "50N20").
            tRet &= BuildLatLongComponent
            tRet &= (Math.Abs(lon) - 100).ToString.PadLeft(2, "0")
        End If

        Return tRet


    End Function

End Class
