' Writes the flight plan as one SQL INSERT statement for a CO_RTE table and merges it into a text
' file of such statements; two coordinate formatters and a reset routine sit beside it. The export
' first reads any existing file to collect route names that begin with the
' departure-plus-destination code. It then builds the VALUES list from the airports, SID, en-route
' airways, STAR, approach and cruise level. Finally it appends the statement to the file text
' unless the same statement is already there. Globals decide whether SID, STAR and approach are
' written, and whether names are generated up front or only on a clash.
Option Explicit On
Imports System.IO
Imports System.Text
Partial Public Class FltPlan

    ''' <summary>
    ''' Does nothing when the route has fewer than two entries. The route name defaults to the
    ''' departure ICAO code followed by the destination code, e.g. EDDF and EGLL give EDDFEGLL.
    ''' </summary>
    Public Sub ExportToFFA320_CoRte_File(ByVal FilePath As String)

        If Me.Route.Count >= 2 Then

            Dim fileFormatStr As String
            Dim CoRtes As New List(Of String)
            Dim cortname As String = Me.DepartureAirportICAOCode & Me.DestinationAirportICAOCode

            If IO.File.Exists(FilePath) Then

                ' Each record is split on the quote-comma-quote sequence, so field 0 is the text
                ' up to and including the route name and field 1 is the departure code.
                Using sr As New FileIO.TextFieldParser(FilePath)
                sr.TextFieldType = FileIO.FieldType.Delimited
                sr.Delimiters = {"','"}
                While Not sr.EndOfData

                    Dim row As Object = sr.ReadFields
                    If CType(row, String()).Length < 2 Then Continue While
                    Dim fistCorte As String = CType(row(0), String)
                    ' Keeps only the text after the last single quote, so a field like VALUES
                    ' ('EDDFEGLL becomes EDDFEGLL. Names starting with the default name are
                    ' collected for naming and duplicate checks later on.
                    fistCorte = fistCorte.Substring(fistCorte.LastIndexOf("'"c) + 1).Trim

                    If fistCorte.StartsWith(cortname) Then

                        CoRtes.Add(fistCorte)

                    End If
                End While

                sr.Close()
                sr.Dispose()
                End Using

                If gOverwriteExistingExportFiles = False Then

                    ' Without overwrite, the name goes through GenerateUniqueID against every
                    ' collected name before the statement is built.
                    cortname = GenerateUniqueID(cortname, CoRtes)

                End If

            End If


            Dim sb As New StringBuilder

            sb.Append("INSERT INTO ""CO_RTE"" (""CoRtName"",""Origin"",""Destination"",""Via"",""STAR"",""Apt"",""AvgWind"",""Dist"",""DistSID"",""DistCo"",""DistJoin"",""DistSTAR"",""DistTOD"",""DistDest"",""Remarks"",""Oceanic"",""ReqAlt"",""ReqSpd"",""Cantops"",""Manpth"",""NOTES"",""RNAV"")" & vbCrLf & "VALUES ('")
            sb.Append(cortname & "','" & Me.DepartureAirportICAOCode & "','")

            ' After the departure code, an exported SID adds three fields: the runway without its
            ' RWY prefix, the SID name and the SID's last waypoint. Otherwise only the runway of
            ' the global GPS plan's departure airport is written, and nothing when that runway is
            ' not set.
            If Me.ActiveSIDPlan IsNot Nothing AndAlso gExportSIDSTARAppr Then

                Dim rwyname As String = Me.ActiveSIDPlan.RunwayName.Replace("RWY", "")

                sb.Append(rwyname & "','" & Me.ActiveSIDPlan.Name & "','")
                If Me.ActiveSIDPlan.ActiveWaypoints.Count > 0 Then sb.Append(Me.ActiveSIDPlan.ActiveWaypoints.Last.Identifier & "','")

            Else

                If gGPSFlightPlan.DepartureAirport.ActiveDepartureRunway IsNot Nothing Then

                    Dim rwyname As String = gGPSFlightPlan.DepartureAirport.ActiveDepartureRunway.Name.Replace("RWY", "")

                    sb.Append(rwyname & "','")

                End If

            End If

            Dim vianame As String = ""
            Dim prevwpt As String = ""

            Dim Rtecheckedcopy As New List(Of FPWpt)
            Rtecheckedcopy.AddRange(Me.ActiveRouteWpts)

            ' Waypoints whose identifier starts with DIS are removed from a working copy, so the
            ' plan's own list stays untouched.
            Dim RemovedDistancePoints As Integer = Rtecheckedcopy.RemoveAll(Function(c As FPWpt) c.Identifier.StartsWith("DIS")) 'nicht exportieren  '

            If Me.ActiveSIDPlan IsNot Nothing AndAlso gExportSIDSTARAppr Then

                If Me.ActiveSIDPlan.ActiveWaypoints.Count > 0 Then

                    ' With an exported SID, everything up to and including the first waypoint
                    ' reached by DCT is discarded. The waypoint after it is written behind a DCT
                    ' token and then removed as well, so the en-route part starts at the SID
                    ' handover.
                    Dim indx As Integer = Rtecheckedcopy.FindIndex(Function(c As FPWpt) c.Via.Trim = "DCT")
                    If indx > -1 Then
                        Rtecheckedcopy.RemoveRange(0, indx + 1)
                        If Rtecheckedcopy.Count > 0 Then
                            sb.Append("'" & "DCT" & "','")
                            vianame = ""
                            sb.Append(Rtecheckedcopy(0).Identifier & "','")
                            Rtecheckedcopy.RemoveAt(0)
                        End If
                    End If


                End If

            End If


            ' When a STAR plan exists, even one that is not exported, the route is cut at its
            ' first DCT leg. That waypoint and all later ones are dropped, leaving the arrival to
            ' the STAR section.
            If Rtecheckedcopy.Count > 0 AndAlso Me.ActiveSTARPlan IsNot Nothing Then

                Dim indx As Integer = Rtecheckedcopy.FindIndex(Function(c As FPWpt) c.Via.Trim = "DCT")
                If indx > -1 Then

                    Rtecheckedcopy.RemoveRange(indx, Rtecheckedcopy.Count - indx)

                End If

            End If

            For Each waypt As FPWpt In Rtecheckedcopy

                If waypt.Identifier <> "DIS" Then

                    ' Skips a waypoint that is already the last written field, such as the SID
                    ' exit repeated in the route.
                    If sb.ToString.EndsWith("'" & waypt.Identifier & "','") = False Then
                        Dim viaHandled As Boolean = False
                        ' Without a SID, a first waypoint reached directly only records its via
                        ' and gets no DCT token.
                        If Me.ActiveSIDPlan Is Nothing Then
                            If waypt Is Rtecheckedcopy(0) Then 'is SID Trans
                                If {"DCT", "", "DIR"}.Contains(waypt.Via.Trim) Then
                                    vianame = waypt.Via.Trim
                                    viaHandled = True
                                End If
                            End If
                        End If
                        If Not viaHandled Then
                            ' Direct legs, and the leg ending at the SID's last waypoint, get a
                            ' DCT token and reset the current airway.
                            If {"DCT", "", "DIR"}.Contains(waypt.Via.Trim) OrElse (Me.ActiveSIDPlan IsNot Nothing AndAlso Me.ActiveSIDPlan.ActiveWaypoints.Count > 0 AndAlso Me.ActiveSIDPlan.ActiveWaypoints.Last.Identifier = waypt.Identifier) Then
                                sb.Append("'" & "DCT" & "','")
                                vianame = ""
                            Else
                                If Not String.IsNullOrEmpty(waypt.Via) Then
                                    ' A new airway name is written once, when it differs from the
                                    ' current airway.
                                    If vianame = "" OrElse vianame <> waypt.Via Then
                                        If waypt.Via <> "DCT" Then
                                            sb.Append(waypt.Via.Trim & "','")
                                            vianame = waypt.Via.Trim
                                            viaHandled = True
                                        End If
                                    End If
                                End If
                                If Not viaHandled Then
                                    ' On a continuing airway the previously written waypoint is
                                    ' cut off (its identifier plus the three-character separator),
                                    ' so only the airway and its final waypoint remain. Example:
                                    ' B, C and D all via UL1 give UL1','B','. C then replaces B
                                    ' and D replaces C, leaving UL1','D','.
                                    If prevwpt <> "" Then
                                        If vianame = waypt.Via Then
                                            If sb.ToString.EndsWith(prevwpt & "','") Then sb.Remove(sb.Length - prevwpt.Length - 3, prevwpt.Length + 3)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        prevwpt = waypt.Identifier
                        sb.Append(waypt.Identifier & "','")
                    End If

                End If
            Next

            If Me.ActiveSTARPlan IsNot Nothing AndAlso gExportSIDSTARAppr Then

                ' Without an en-route transition, the STAR's first waypoint is added behind a DCT
                ' token unless it is already the last field.
                If Me.ActiveSTARPlan.EnrouteTransitionSTAR Is Nothing Then 'ist plausible, doppelte FP IDs vorm Anflug prüfen

                    If sb.ToString.EndsWith(Me.ActiveSTARPlan.ActiveWaypoints.First.Identifier & "','") = False Then

                        sb.Append("'" & "DCT" & "','" & Me.ActiveSTARPlan.ActiveWaypoints.First.Identifier & "','")

                    End If

                End If

                sb.Append(Me.ActiveSTARPlan.Name & "','")

                If Me.ActiveSTARPlan.EnrouteTransitionSTAR IsNot Nothing Then

                    sb.Append(Me.ActiveSTARPlan.EnrouteTransitionName & "','")

                End If

            End If

            sb.Append(Me.DestinationAirportICAOCode & "','")

            If gExportSIDSTARAppr Then

                If Me.ActiveApproachPlan IsNot Nothing Then

                    If Not {ApproachType.Unknown, ApproachType.VFROverheadPattern, ApproachType.VFRPattern, ApproachType.VisualStraightIn}.Contains(Me.ActiveApproachPlan.Type) Then

                        Dim appdef As String = Me.ActiveApproachPlan.Name

                        ' When the second and fourth characters are not digits, the runway name is
                        ' inserted at position 3. For example, a name ILSZ with runway 27 becomes
                        ' ILS27Z.
                        If appdef.Length > 3 AndAlso IsNumeric(appdef(1)) = False AndAlso IsNumeric(appdef(3)) = False Then

                            appdef = appdef.Insert(3, Me.ActiveApproachPlan.RwyName)

                        End If

                        sb.Append(appdef & "','")

                        If Not String.IsNullOrEmpty(Me.ActiveApproachPlan.ApproachTransitionName) Then

                            sb.Append(Me.ActiveApproachPlan.ApproachTransitionName & "','")

                        End If

                    End If


                End If

            End If

            ' Fills the remaining columns with fixed zeros and one empty field, then adds the
            ' cruise level from ConvertToFlightLevel and closes the VALUES list.
            sb.Append("0','0','0','0','0','0','0','','0','")
            sb.Append(ConvertToFlightLevel(Me.CruiseAltitude, Me.CruiseAltitude - 1000, False).ToString.Trim & ")")

            If IO.File.Exists(FilePath) Then

                Using sw As New StreamReader(FilePath)

                    fileFormatStr = sw.ReadToEnd()

                    sw.Close()

                End Using

                ' Existing text that ends with neither a semicolon nor a closing parenthesis gets
                ' a closing parenthesis before anything is appended. An empty file is left as it
                ' is.
                If fileFormatStr.Length > 0 AndAlso CStr(fileFormatStr.Last) <> ";" Then
                    If CStr(fileFormatStr.Last) <> ")" Then
                        fileFormatStr &= ")"
                    End If
                End If

                ' Nothing is appended when the exact statement is already in the file, but the
                ' file is still rewritten below.
                If fileFormatStr.Contains(sb.ToString.Trim) = False Then

                    If gOverwriteExistingExportFiles Then

                        ' In overwrite mode the statement is tried under each collected name. If
                        ' any of these variants is already in the file, the route counts as
                        ' present and is not appended.
                        Dim SameCorteFound As Boolean = False
                        'check if special corte exists
                        For Each corteName As String In CoRtes

                            Dim cortetext As String = String.Copy(sb.ToString)
                            cortetext = cortetext.Replace(cortname, corteName)
                            If fileFormatStr.Contains(cortetext) Then
                                SameCorteFound = True
                                Exit For
                            End If

                        Next

                        If Not SameCorteFound Then

                            ' The name is replaced through GenerateUniqueID only when it is
                            ' already taken in the file. The change applies to the statement and
                            ' to the name reported at the end.
                            If CoRtes.Contains(cortname) Then

                                Dim newname As String = GenerateUniqueID(cortname, CoRtes)
                                sb.Replace(cortname, newname)
                                cortname = newname

                            End If

                            ' The statement is appended straight after the previous text, with no
                            ' separator between them.
                            fileFormatStr &= sb.ToString

                        End If

                    Else
                        fileFormatStr &= sb.ToString
                    End If


                End If

                ' The whole file is rewritten from the merged text.
                Using sw As New StreamWriter(FilePath)
                    sw.Write(fileFormatStr)
                    sw.Close()
                End Using

            Else
                Using sw As New StreamWriter(FilePath)
                    sw.Write(sb.ToString)
                    sw.Close()
                End Using
            End If

            PublishPhrase("Flight Plan " & cortname & ")", Drawing.Color.Aqua)

        End If

    End Sub

    ''' <summary>
    ''' Formats a position as a hemisphere letter plus absolute decimal degrees rounded to three
    ''' places. For example, latitude 50.03333 and longitude -8.5 give N50.033/W8.5. A missing or
    ''' empty waypoint position gives an empty string.
    ''' </summary>
    Private Function GetFPWptStr(ByVal wpt As FPWpt) As String

        If wpt Is Nothing OrElse wpt.Position Is Nothing OrElse wpt.Position.IsEmpty Then Return ""

        Dim sb As New StringBuilder

        If wpt.Position.Latitude >= 0 Then
            sb.Append("N")
        Else
            sb.Append("S")
        End If
        sb.Append(Math.Abs(Math.Round(wpt.Position.Latitude.Value, 3)))
        sb.Append("/")
        If wpt.Position.Longitude >= 0 Then
            sb.Append("E")
        Else
            sb.Append("W")
        End If
        sb.Append(Math.Abs(Math.Round(wpt.Position.Longitude.Value, 3)))
        '----
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Builds a compact form: hemisphere letter, then degrees truncated toward zero and padded to
    ''' two digits for latitude or three for longitude, then minutes in tenths padded to three
    ''' digits. A missing position gives an empty string.
    ''' </summary>
    Private Function GetFPCoordsStr(ByVal wpt As FPWpt) As String

        If wpt Is Nothing OrElse wpt.Position Is Nothing OrElse wpt.Position.IsEmpty Then Return ""

        Dim sb As New StringBuilder

        Dim DegY As Integer
        Dim MinY As Integer

        If wpt.Position.Latitude >= 0 Then
            sb.Append("N")

        Else
            sb.Append("S")

        End If
        DegY = CInt(Fix(CDbl(wpt.Position.Latitude.Value)))

        sb.Append(Math.Abs(DegY).ToString.PadLeft(2, "0"c))

        MinY = 0

        If DegY <> 0 Then
            ' Mod by the whole degrees leaves the signed fraction, which becomes minutes in
            ' tenths; Abs drops the sign later. E.g. 50.5 leaves 0.5, times 60 is 30.0, stored as
            ' 300, giving N50300. Likewise -33.25 gives -150 and so S33150.
            MinY = CInt(Math.Round(CDec((wpt.Position.Latitude.Value Mod DegY) * 60), 1) * 10)
        Else
            ' Below one degree, the whole value is itself the fraction.
            MinY = CInt(Math.Round(CDec(wpt.Position.Latitude.Value * 60), 1) * 10)

        End If

        sb.Append(Math.Abs(MinY).ToString.PadLeft(3, "0"c))

        If wpt.Position.Longitude >= 0 Then
            sb.Append("E")

        Else
            sb.Append("W")
        End If
        ' Longitude reuses the same variables. For example, 8.5 gives E008300.
        DegY = CInt(Fix(CDbl(wpt.Position.Longitude.Value)))
        sb.Append(Math.Abs(DegY).ToString.PadLeft(3, "0"c))

        If DegY <> 0 Then
            MinY = CInt(Math.Round(CDec((wpt.Position.Longitude.Value Mod DegY) * 60), 1) * 10)
        Else
            MinY = CInt(Math.Round(CDec(wpt.Position.Longitude.Value * 60), 1) * 10)

        End If
        sb.Append(Math.Abs(MinY).ToString.PadLeft(3, "0"c))
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Empties the route and clears both airports and their codes. The SID, STAR and approach plans
    ''' are not touched here.
    ''' </summary>
    Public Sub ClearFlightPlan()
        Me.Route.Clear()
        Me.DestinationAirport = Nothing
        Me.DestinationAirportICAOCode = ""
        Me.DepartureAirport = Nothing
        Me.DepartureAirportICAOCode = ""

    End Sub

End Class
