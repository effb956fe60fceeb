Imports P2A2021.myMath
Imports P2A2021.myConstants
Imports P2A2021.myEnums
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET.MapProviders
Imports System.IO
Imports P2A2021.ACCFAccess
Imports P2A2021.Args

Partial Public Class FltPlan

    ''' <summary>
    ''' Builds one company-route record as period-separated fields and writes it to FilePath, either
    ''' as a new file or appended to the existing one, then announces the route name it used.
    ''' </summary>
    Public Sub ExportToFFA320NAV_CoRte_File(ByVal FilePath As String)

        ' With fewer than two route points there is no departure/destination pair, so nothing is
        ' written or announced.
        If Me.Route.Count < 2 Then Exit Sub

        Dim FileContent As String

        Dim ExistingCoRtes As New List(Of String)
        ' The route name starts as departure ICAO followed by destination ICAO, e.g. "EDDM" and
        ' "EDDF" give "EDDMEDDF".
        Dim NewCoRTe As String = DepartureAirportICAOCode & DestinationAirportICAOCode
        If IO.File.Exists(FilePath) Then
            Using reader As New FileIO.TextFieldParser(FilePath)
            reader.TextFieldType = FileIO.FieldType.Delimited
            reader.Delimiters = {PERIOD}
            Dim Row
            While Not reader.EndOfData
                Row = reader.ReadFields()
                ' The first field of each stored record holds the route name. Every name starting
                ' with the airport pair is collected, so suffixed variants count as taken too.
                If CStr(Row(0)).Trim.StartsWith(NewCoRTe) Then
                    ExistingCoRtes.Add(Row(0))
                End If
            End While
            reader.Close()
            End Using
            ' When overwriting, the plain pair name is kept here; whether a stored name is reused
            ' is decided after the record is built, by comparing content.
            If Not gOverwriteExistingExportFiles Then
                'Find a new CoRteName
                NewCoRTe = getNewFileName(NewCoRTe, ExistingCoRtes)
            End If
        End If

        Dim sb As New System.Text.StringBuilder
        ' Each record starts on a new line after a remark line, so appended records stay separate.
        sb.Append(NEWLINE & PREFIX_COMMENTS & " " & REMARKS_MARK_CONDOR_FLIGHTPLAN & NEWLINE)

        sb.Append(NewCoRTe & PERIOD & DepartureAirportICAOCode & PERIOD)

        If Me.ActiveSIDPlan IsNot Nothing AndAlso gExportSIDSTARWaypoints Then
            Dim RunwayName As String = Me.ActiveSIDPlan.RunwayName.Replace(TXT_PREFIX_RUNWAY, "")
            sb.Append(RunwayName & PERIOD & Me.ActiveSIDPlan.Name & PERIOD)
            'END the last Waypoint of the SID
            sb.Append(Me.ActiveSIDPlan.ActiveWaypoints.Last.Identifier & PERIOD)
            '(there is no need to exclude the first wpt as it is always VOR,NDB or Airport which are excluded from routepoints)
            'there can be 2 VIAs at start of Enroute. They would be "DCT" and a named one ignored to avoid dumping of some airplanes
            'normally we assume the Correct Waypoints are named correctly by the Pilots
            'but between the SID and Enroute Any VIAs except DCT might cause Errors and should be unnamed already
        ElseIf GGPSFlightPlan.DepartureAirport.ActiveDepartureRunway IsNot Nothing AndAlso gExportSIDSTARWaypoints Then
            'The starting runway may heave been set cause not all airplanes rely on a sid. SO  NO  SID Needed
            'but then we add the runwayname as waypoint
            Dim RunwayName As String = GGPSFlightPlan.DepartureAirport.ActiveDepartureRunway.Name.Replace(TXT_PREFIX_RUNWAY, "")
            sb.Append(RunwayName & PERIOD)
        End If

        '**** If we dont export SIDs and STARs then we dont treat Wpts for Dashes or VIA
        Dim PreviousVia As String = ""
        Dim PreviousId As String = ""

        'From the Moment we got rid of the SID VIA it should be clear.
        'The Next SID VIA is OUR VIA
        'Then the VIA or dash follows from the GPX.
        'There remains the problem of having a VIA Dash VIA. 
        'That may in most cases be ok as it says also: from VIA1 using VIA2 to Wpt
        'So we should from now on ALWAYS write the VIA with the Identifier of the Wpt.

        'First remove unwanted Rerout Waypoints
        Dim tRoute As New List(Of FPWpt)
        tRoute.AddRange(ActiveRouteWpts)
        ' Points above cruise altitude are removed only from this copy; ActiveRouteWpts keeps
        ' them.
        Dim REmovedWptCount As Integer = tRoute.RemoveAll(Function(p) p.AAltitude > CruiseAltitude)

        If ActiveSIDPlan IsNot Nothing AndAlso gExportSIDSTARAppr Then
            If ActiveSIDPlan.ActiveWaypoints.Count > 0 Then
                ' Everything up to and including the first point matched by cSidEnrouteWpt is
                ' dropped, because the SID name already covers it. The next point is then written
                ' after a DCT. If nothing matches, the route stays whole.
                Dim StartIndex As Integer = tRoute.FindIndex(AddressOf cSidEnrouteWpt)
                If StartIndex > -1 Then
                    tRoute.RemoveRange(0, StartIndex + 1)
                    If tRoute.Count > 0 Then
                        'we have to Insert an Enroute VIA
                        sb.Append(DCT & PERIOD)
                        PreviousVia = ""
                        sb.Append(tRoute(0).Identifier & PERIOD)
                        tRoute.RemoveAt(0)
                    End If
                End If

            End If
        End If

        For Each Wpt As FPWpt In tRoute
            'Resulting logic Only register Vias immediately followed by Wpt but  don't export DUMMY or AIRWAY in between

            If Not Wpt.Identifier = DUMMY Then
                If Not sb.ToString.Trim.Split(" ").Last = Wpt.Identifier Then
                    Dim FirstViaRegistered As Boolean = False
                    If ActiveSIDPlan Is Nothing Then
                        'We need more checking here as Condor Flight planner writes VOR or NDB sometimes as VIA without Gain
                        If Wpt Is tRoute(0) AndAlso WaypointsListDirectVIAs.Contains(Wpt.Via.Trim) Then
                            PreviousVia = Wpt.Via.Trim
                            FirstViaRegistered = True
                        End If
                    End If
                    If Not FirstViaRegistered Then
                        If WaypointsListDirectVIAs.Contains(Wpt.Via.Trim) Then
                            '**** If we dont export SIDs and STARs then we dont treat Wpts for Dashes or VIA
                            sb.Append(DCT & PERIOD)
                            PreviousVia = ""
                        Else
                            '** Wpt.Via.Trim = AWY Resolved or navaid wpt.vIA,220
                            Dim ViaAppended As Boolean = False
                            If Not String.IsNullOrEmpty(Wpt.Via) Then
                                ' An airway is written only when it differs from the previous one,
                                ' so consecutive points on the same airway share one airway entry.
                                If PreviousVia = "" OrElse Not PreviousVia = Wpt.Via Then
                                    If Not Wpt.Via = DCT Then
                                        sb.Append(Wpt.Via.Trim & PERIOD)
                                        PreviousVia = Wpt.Via.Trim
                                        ViaAppended = True
                                    End If

                                End If
                            End If
                            If Not ViaAppended AndAlso Not PreviousId = "" Then
                                'Here we register any Vias which once had a VIA but after SID a VOR or NDB occured
                                If PreviousVia = Wpt.Via Then
                                    ' When the via repeats without being written, the previous
                                    ' point is removed from the record, so the airway runs on to
                                    ' this point. E.g. "UL608.ABC." followed by DEF via UL608
                                    ' becomes "UL608.DEF.".
                                    If sb.ToString.EndsWith(PreviousId & PERIOD) Then sb.Length -= (PreviousId & PERIOD).Length ' Cause the VIA should be exported later as additional Wpt.
                                End If
                            End If
                        End If
                    End If
                    ' Remembered for the removal above on the next point.
                    PreviousId = Wpt.Identifier
                    sb.Append(Wpt.Identifier & PERIOD)
                End If
            End If
        Next

        '****** Depending on the logic here we export a Waypoint TWICE if there is a STAR AND the Appr. begins with the same
        'So if a SID and a STAR exist WE ONLY export the STAR TILL its end. 
        'We dont export the first Wpt cause they do not know fixes on arrival
        If ActiveSTARPlan IsNot Nothing AndAlso gExportSIDSTARAppr Then
            If gExportSIDSTARWaypoints Then
                'Here to consider: When flying a  SIDless STAR we should start with the wpt that is the entry of this STAR 
                ' so remove the Entrynav stuff to overcome any confusion.
                'In Reality we kinkd of have to search the fpl waypoints backwards to find the entry of this route. A START with 2Eintos from Rixdorf is NOT in there but straight into enroute till MUHLDORF from where it goes directly to the STAR
                'We ONLY know the exit=end of the SID IF we read Trafficwaypoint indexes
                If ActiveSTARPlan.EnrouteTransitionSTAR Is Nothing Then
                    ' With no enroute transition, a DCT to the STAR's first point is added unless
                    ' the record already ends on it. This keeps the entry point from appearing
                    ' twice.
                    If Not sb.ToString.EndsWith(ActiveSTARPlan.ActiveWaypoints.First.Identifier & PERIOD) Then
                        sb.Append(DCT & PERIOD & ActiveSTARPlan.ActiveWaypoints.First.Identifier & PERIOD)
                    End If
                End If
                sb.Append(ActiveSTARPlan.Name & PERIOD)
                If Not ActiveSTARPlan.EnrouteTransitionSTAR Is Nothing Then
                    sb.Append(ActiveSTARPlan.EnrouteTransitionName & PERIOD)
                End If
            ElseIf Not sb.ToString.EndsWith(ActiveSTARPlan.ActiveWaypoints.First.Identifier & PERIOD) Then
                sb.Append(DCT & PERIOD & ActiveSTARPlan.ActiveWaypoints.First.Identifier & PERIOD)
            End If
        End If
        sb.Append(DestinationAirportICAOCode & PERIOD)

        '** APPROACHROUTE
        If gExportSIDSTARAppr AndAlso Not ActiveApproachPlan Is Nothing Then
            ' Unknown and visual approaches are left out; only the other approach types get a name
            ' field.
            If Not {ApproachType.Unknown,
           ApproachType.VFROverheadPattern,
           ApproachType.VFRPattern,
           ApproachType.VisualStraightIn}.Contains(ActiveApproachPlan.Type) Then

                Dim ApprName As String = ActiveApproachPlan.Name
                ' A digit as second character means the name starts with a runway number. Some
                ' numbers get "R" added after them, e.g. "01Y" becomes "01RY"; the others stay
                ' unchanged.
                If IsNumeric(ApprName(1)) Then
                    'Here we have to Change "07Y" or "35R" into "25RY" or "25LZ"
                    'OK this is done by adding RWY char
                    Select Case True
                        Case ApprName.StartsWith("01")
                            ApprName = ApprName.Replace("01", "01R")
                        Case ApprName.StartsWith("02")
                            ApprName = ApprName.Replace("02", "02R")
                        Case ApprName.StartsWith("03")
                            ApprName = ApprName.Replace("03", "03R")
                        Case ApprName.StartsWith("04")
                            ApprName = ApprName.Replace("04", "04")
                        Case ApprName.StartsWith("05")
                            ApprName = ApprName.Replace("05", "05")
                        Case ApprName.StartsWith("06")
                            ApprName = ApprName.Replace("06", "06")
                        Case ApprName.StartsWith("07")
                            ApprName = ApprName.Replace("07", "07")
                        Case ApprName.StartsWith("08")
                            ApprName = ApprName.Replace("08", "08")
                        Case ApprName.StartsWith("09")
                            ApprName = ApprName.Replace("09", "09")
                        Case ApprName.StartsWith("10")
                            ApprName = ApprName.Replace("10", "10R")
                        Case ApprName.StartsWith("11")
                            ApprName = ApprName.Replace("11", "11R")
                        Case ApprName.StartsWith("12")
                            ApprName = ApprName.Replace("12", "12")
                        Case ApprName.StartsWith("13")
                            ApprName = ApprName.Replace("13", "13")
                        Case ApprName.StartsWith("14")
                            ApprName = ApprName.Replace("14", "14")
                        Case ApprName.StartsWith("15")
                            ApprName = ApprName.Replace("15", "15")
                        Case ApprName.StartsWith("16")
                            ApprName = ApprName.Replace("16", "16")
                        Case ApprName.StartsWith("17")
                            ApprName = ApprName.Replace("17", "17")
                        Case ApprName.StartsWith("18")
                            ApprName = ApprName.Replace("18", "18")
                        Case ApprName.StartsWith("19")
                            ApprName = ApprName.Replace("19", "19R")
                        Case ApprName.StartsWith("20")
                            ApprName = ApprName.Replace("20", "20R")
                        Case ApprName.StartsWith("21")
                            ApprName = ApprName.Replace("21", "21")
                    End Select
                Else
                    'some APPRs like "Z13" or "I02" have already a RWY CHAR
                    If ApprName.Length > 3 Then
                        ' When the fourth character is not a digit, the approach's runway name is
                        ' inserted at position 3. Names of three characters or fewer are left as
                        ' they are.
                        If Not IsNumeric(ApprName(3)) Then
                            'FSX Vehicle flight Computers write rwy approaches in the GPX without RWYchars as simulator aren similar
                            ApprName = ApprName.Insert(3, ActiveApproachPlan.RwyName)
                        End If
                    End If
                End If
                sb.Append(ApprName & PERIOD)
                If Not String.IsNullOrEmpty(ActiveApproachPlan.ApproachTransitionName) Then
                    sb.Append(ActiveApproachPlan.ApproachTransitionName & PERIOD)
                End If
            End If
        End If
        sb.Append(DCT & PERIOD)

        ' The last field is the cruise level from ConvertToFlightLevel, trimmed.
        sb.Append(ConvertToFlightLevel(CruiseAltitude, CruiseAltitude - 1000, False).ToString.Trim & PERIOD)

        If IO.File.Exists(FilePath) Then
            Using sr As New System.IO.StreamReader(FilePath)
                FileContent = sr.ReadToEnd()
                sr.Close()
            End Using
            ' A trailing "." or ":" is stripped before anything is appended.
            If FileContent.Length > 0 AndAlso (FileContent.Last = "." OrElse FileContent.Last = ":") Then FileContent = FileContent.Remove(FileContent.Length - 1, 1)
            ' If the identical record is already in the file, nothing is added, but the file is
            ' still rewritten below.
            If Not FileContent.Contains(sb.ToString.Trim) Then
                If gOverwriteExistingExportFiles Then
                    Dim InsertedFoundCorte As Boolean = False
                    For Each FoundCorte As String In ExistingCoRtes
                        ' Each stored name is tried in place of the new one. If the file already
                        ' holds the record under that name, that name is reused and nothing is
                        ' appended.
                        Dim PseudoContent As String = String.Copy(sb.ToString)
                        PseudoContent = PseudoContent.Replace(NewCoRTe, FoundCorte)
                        If FileContent.Contains(PseudoContent) Then
                            InsertedFoundCorte = True
                            NewCoRTe = FoundCorte
                            Exit For
                        End If
                    Next
                    If Not InsertedFoundCorte Then
                        ' Otherwise a name that is already taken is swapped for a fresh one from
                        ' getNewFileName before appending.
                        If ExistingCoRtes.Contains(NewCoRTe) Then
                            'Find a new CoRteName
                            Dim NewNewCorteName As String = getNewFileName(NewCoRTe, ExistingCoRtes)
                            sb.Replace(NewCoRTe, NewNewCorteName)
                            NewCoRTe = NewNewCorteName
                        End If
                        FileContent = FileContent & sb.ToString
                    End If
                Else
                    FileContent = FileContent & sb.ToString
                End If

            End If
            ' The whole file is rewritten from FileContent rather than appended in place.
            Using sw As New System.IO.StreamWriter(FilePath)
                sw.Write(FileContent)
                sw.Close()
            End Using
        Else
            Using sw As New System.IO.StreamWriter(FilePath)
                sw.Write(sb.ToString)
                sw.Close()
            End Using
        End If
        ' This announces the name actually saved: a reused stored name, a fresh name, or the plain
        ' pair.
        PublishPhrase(PHRASE_SUCCESSFULLY_EXPORTED_FLIGHTPLAN_TO_A320_CORTE & NewCoRTe & PERIOD, Color.Aqua)

    End Sub

End Class
