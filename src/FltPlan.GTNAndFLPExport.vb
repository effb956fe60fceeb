' Writes the current flight plan to a text file in one of three route formats. Each method builds
' the whole text in a StringBuilder from the plan's departure, ActiveRouteWpts, destination and
' active SID, STAR and approach, then writes it to the path in one StreamWriter call and passes a
' "saved" message to PublishPhrase. ExportToGTN_GFP produces one comma-separated line and folds
' runs of waypoints on the same airway into an entry and exit point. The two FLP methods write
' "[Airbus]" key=value lines and skip route entries whose identifier is "DIRECT".
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports GMap.NET

Partial Public Class FltPlan

    Public Sub ExportToGTN_GFP(FilePath As String, ExportWptLatLon As Boolean)

        Dim sb As New StringBuilder
        ' The departure identifier is appended straight after this header with no comma between
        ' them.
        If ActiveSIDPlan IsNot Nothing Then
            'Add runway + SID
            sb.Append("DEP,ICAO")
        Else
            'Only add departure airport ident
            sb.Append("DEP,CUSTOM")
        End If

        ' When StringContainsOneOf matches one of these letters and the ident starts with "0", the
        ' zero is dropped, so "0K7" becomes "K7".
        Dim tmp = Route(0).Identifier
        If StringContainsOneOf(tmp, New List(Of String)({"K", "W", "Z", "C", "E", "P", "L", "M", "N", "T"})) Then
            If tmp.StartsWith("0") Then
                tmp = tmp.Remove(0, 1)
            End If
        End If

        sb.Append(tmp)

        If Me.ActiveSIDPlan IsNot Nothing Then
            If gExportSIDSTARAppr Then
                sb.Append("," & Me.ActiveSIDPlan.Name)
                If Not String.IsNullOrEmpty(Me.ActiveSIDPlan.EnrouteTransitionName) Then
                    sb.Append("," & Me.ActiveSIDPlan.EnrouteTransitionName)
                End If
                sb.Append("," & Me.ActiveSIDPlan.RunwayName.Replace("RW", ""))
                ' Runways ending in a digit get "/999": "RW16" gives "16/999", while "RW16L" ends
                ' in a letter and stays "16L".
                If IsNumeric(sb.ToString().Last) Then
                    sb.Append("/999")
                End If
            End If
        End If

        Dim lastViaName As String = ""
        Dim lastIdent As String = ""
        Dim lastwpt As FPWpt = Nothing

        Dim tmpList As List(Of FPWpt) = ActiveRouteWpts
        ' DIRECT placeholders are removed so they are neither emitted nor counted as the previous
        ' airway point.
        tmpList.RemoveAll(Function(x) x.Identifier = "DIRECT")

        ' Holds the coordinate text from one step to the next; while ExportWptLatLon is False it
        ' stays Nothing and no coordinates are written.
        Dim tmpObj As Object = Nothing
        If tmpList.Count > 0 Then

            If ExportWptLatLon Then
                tmpObj = WptLatLonToString(tmpList(0))
            End If

            sb.Append("," & tmpList(0).Identifier & IIf(Not String.IsNullOrEmpty(tmpObj), "," & tmpObj, ""))

        End If

        For i As Integer = 1 To tmpList.Count - 1


            Dim thiswpt = tmpList(i)


            ' User waypoints have no navaid name, so they go out as an empty field plus
            ' coordinates; lastViaName and lastIdent are left unchanged.
            If thiswpt.Type = FPWaypointType.UserDefined Then
                ' get the position in lat/long
                ' output this as ,lat,long
                sb.Append(",," & WptLatLonToString(thiswpt))


                Continue For
            End If

            If ExportWptLatLon Then
                tmpObj = WptLatLonToString(thiswpt)
            End If

            ' A direct leg clears lastViaName so the next airway waypoint opens a new airway and
            ' waypoint pair.
            If thiswpt.Via = "DIRECT" Then
                sb.Append("," & thiswpt.Identifier & IIf(Not String.IsNullOrEmpty(tmpObj), "," & tmpObj, ""))

                lastViaName = ""


                Continue For
            End If

            If lastViaName = "" AndAlso Not String.IsNullOrEmpty(thiswpt.Via) AndAlso thiswpt.Via <> "DIRECT" Then
                sb.Append("," & thiswpt.Via)
                sb.Append("," & thiswpt.Identifier)
                lastViaName = thiswpt.Via
            ElseIf thiswpt.Via <> "DIRECT" AndAlso thiswpt.Via = lastViaName Then


                ' On the same airway, the last ",lastIdent" in the text is overwritten with the
                ' new ident, so only the exit point remains: ",V23,SEA" followed by OLM on V23
                ' becomes ",V23,OLM".
                Dim exitPos As Integer = sb.ToString().LastIndexOf("," & lastIdent)
                If exitPos >= 0 Then
                    sb.Remove(exitPos + 1, lastIdent.Length)
                    sb.Insert(exitPos + 1, thiswpt.Identifier)
                End If

            ElseIf thiswpt.Via <> "DIRECT" AndAlso thiswpt.Via <> lastViaName Then

                If Not String.IsNullOrEmpty(tmpObj) Then
                    sb.Append("," & WptLatLonToString(thiswpt))
                End If

                sb.Append("," & thiswpt.Via)
                sb.Append("," & thiswpt.Identifier)
                lastViaName = thiswpt.Via

            End If

            ' Kept for the in-place replacement above; user and direct waypoints skip this line.
            lastIdent = thiswpt.Identifier

            lastwpt = thiswpt
        Next


        ' Re-reads the coordinates of the last waypoint that went through the airway branches and
        ' appends them once more after the loop.
        If ExportWptLatLon Then
            tmpObj = WptLatLonToString(lastwpt)
        End If

        If Not String.IsNullOrEmpty(tmpObj) Then
            sb.Append("," & tmpObj)
        End If

        tmp = Me.DestinationAirportICAOCode
        If StringContainsOneOf(tmp, New List(Of String)({"K", "W", "Z", "C", "E", "P", "L", "M", "N", "T"})) Then
            If tmp.StartsWith("0") Then
                tmp = tmp.Remove(0, 1)
            End If
        End If

        If Me.ActiveSTARPlan IsNot Nothing AndAlso gExportSIDSTARAppr Then
            'Add STAR
            sb.Append("," & tmp)
        Else
            sb.Append("," & tmp)
        End If

        If Me.ActiveSTARPlan IsNot Nothing Then
            If gExportSIDSTARAppr Then
                sb.Append("," & Me.ActiveSTARPlan.Name)
                If Not String.IsNullOrEmpty(Me.ActiveSTARPlan.EnrouteTransitionName) Then


                    sb.Append("," & Me.ActiveSTARPlan.EnrouteTransitionName)
                End If
                ' No runway is written when RunwayName is empty or "None"; when a runway is
                ' written, a trailing comma follows it.
                If Not String.IsNullOrEmpty(Me.ActiveSTARPlan.RunwayName) Then
                    If Me.ActiveSTARPlan.RunwayName <> "None" Then
                        sb.Append("," & Me.ActiveSTARPlan.RunwayName.Replace("RW", ""))
                        If IsNumeric(sb.ToString().Last) Then
                            sb.Append("/999")
                        End If
                        sb.Append(",")
                    End If
                End If
            End If
        End If

        If Me.ActiveApproachPlan IsNot Nothing Then
            If gExportSIDSTARAppr Then
                ' The approach field is a one-letter type code joined to the runway, so an ILS to
                ' "RW16L" gives "I16L". Types not listed here add no letter.
                sb.Append(",")
                Select Case Me.ActiveApproachPlan.Type
                    Case ApproachType.ILS
                        sb.Append("I")
                    Case ApproachType.Localizer_Backcourse
                        sb.Append("B")
                    Case ApproachType.VOR_DME
                        sb.Append("D")
                    Case ApproachType.GPS
                        sb.Append("G")
                    Case ApproachType.LocalizerOnly
                        sb.Append("L")
                    Case ApproachType.NDB
                        sb.Append("N")
                    Case ApproachType.NDB_DME
                        sb.Append("Q")
                    Case ApproachType.RNAV
                        sb.Append("R")
                    Case ApproachType.VORTAC
                        sb.Append("T")
                    Case ApproachType.TACAN
                        sb.Append("U")
                    Case ApproachType.VOR
                        sb.Append("V")
                End Select

                sb.Append(Me.ActiveApproachPlan.RunwayName.Replace("RW", ""))
                If Not String.IsNullOrEmpty(Me.ActiveApproachPlan.ApproachTransitionName) Then
                    sb.Append("," & Me.ActiveApproachPlan.ApproachTransitionName)
                End If
            End If
        End If

        ' StreamWriter(path) replaces any existing file at the path.
        Using sr As New StreamWriter(FilePath)
            sr.Write(sb.ToString)
            sr.Close()
        End Using

        PublishPhrase("Flight plan saved to " & Path.GetFileName(FilePath) & ".", Color.Aqua)

    End Sub
    Public Sub ExportToAerosoftAirbus_FLP(Filepath As String)

        Dim sb As New StringBuilder

        ' Empty values such as "SID=" are still written when a procedure is missing, so every key
        ' is present in the file.
        sb.AppendLine("[Airbus]")
        sb.AppendLine("Name=" & Me.Name)
        sb.AppendLine("Departure=" & Me.DepartureAirportICAOCode)
        sb.AppendLine("Destination=" & Me.DestinationAirportICAOCode)
        If Me.ActiveSIDPlan Is Nothing Then
            sb.AppendLine("DeparturePD=")
        Else
            ' The runway follows the ICAO code directly, e.g. "KSEA" and "RW16L" give "KSEA16L".
            sb.AppendLine("DeparturePD=" & Me.DepartureAirportICAOCode & Me.ActiveSIDPlan.RunwayName.Replace("RW", ""))
        End If
        If Me.ActiveApproachPlan Is Nothing Then
            sb.AppendLine("ArrivalPD=")
            sb.AppendLine("ArrivalName=")
        Else
            sb.AppendLine("ArrivalPD=" & Me.DestinationAirportICAOCode & Me.ActiveApproachPlan.RunwayName.Replace("RW", ""))
            sb.AppendLine("ArrivalName=" & Me.ActiveApproachPlan.TypeName & Me.ActiveApproachPlan.RunwayName.Replace("RW", ""))
        End If

        If Me.ActiveSIDPlan Is Nothing Then
            sb.AppendLine("SID=")
        Else
            sb.AppendLine("SID=" & Me.ActiveSIDPlan.Name)
        End If
        If Me.ActiveSTARPlan Is Nothing Then
            sb.AppendLine("STAR=")
        Else
            sb.AppendLine("STAR=" & Me.ActiveSTARPlan.Name)
        End If
        If Me.ActiveApproachTransition Is Nothing Then
            sb.AppendLine("ArrivalTransition=")
        Else
            sb.AppendLine("ArrivalTransition=" & Me.ActiveApproachTransition.Identifier)
        End If

        ' Numbering starts at 1 and advances only for written waypoints, so skipped DIRECT entries
        ' leave no gaps.
        Dim count As Integer = 1
        For Each wpt In ActiveRouteWpts
            If Not wpt.Identifier = "DIRECT" Then
                sb.AppendLine("Waypoint" & count & "=1," & wpt.FltFactorShortIdentifier)
                ' Invariant culture keeps "." as the decimal separator whatever the machine's
                ' locale.
                sb.AppendLine("Waypoint" & count & "Pos=" & Convert.ToString(wpt.Position.Latitude, CultureInfo.InvariantCulture) & "," & Convert.ToString(wpt.Position.Longitude, CultureInfo.InvariantCulture))
                count += 1
            End If
        Next

        Using sr As New StreamWriter(Filepath)
            sr.Write(sb.ToString)
            sr.Close()
        End Using

        PublishPhrase("Flight plan saved to " & Path.GetFileName(Filepath) & ".", Color.Aqua)

    End Sub

    Public Sub ExportToFlightFactor_FLP(Filepath As String)

        Dim sb As New StringBuilder

        ' Only departure and destination are written as keys; the route follows as numbered lines.
        sb.AppendLine("[Airbus]")
        sb.AppendLine("Departure=" & Me.DepartureAirportICAOCode)
        sb.AppendLine("Destination=" & Me.DestinationAirportICAOCode)


        Dim count As Integer = 1
        For Each wpt In ActiveRouteWpts
            If Not wpt.Identifier = "DIRECT" Then

                ' A missing PreviousWaypoint is filled in from list order, which changes the
                ' waypoint object itself. IndexOf finds the first equal entry.
                If wpt.PreviousWaypoint Is Nothing Then
                    If Me.ActiveRouteWpts.IndexOf(wpt) > 0 Then
                        Dim ind As Integer = Me.ActiveRouteWpts.IndexOf(wpt)
                        wpt.PreviousWaypoint = Me.ActiveRouteWpts(ind - 1)
                    End If
                End If

                ' The first route entry has no predecessor and is never written.
                If wpt.PreviousWaypoint Is Nothing Then
                    Continue For
                End If

                If wpt.Identifier.StartsWith("T") Then

                    Continue For
                End If

                If wpt.Identifier = "DIRECT" Then

                    Continue For
                End If

                ' Legs flown DIRECT, or whose airway name contains "T" or "J", get an empty airway
                ' field.
                If wpt.Via = "DIRECT" OrElse wpt.Via.Contains("T") OrElse wpt.Via.Contains("J") Then
                    sb.AppendLine("Waypoint" & count & "=1,")
                Else
                    sb.AppendLine("Waypoint" & count & "=1," & wpt.Via)
                End If

                ' Each entry writes three lines under the same WaypointN key: the airway, the
                ' start point and the end point. When the predecessor is a DIRECT placeholder, the
                ' point before it is used as the start.
                If wpt.PreviousWaypoint.Identifier <> "DIRECT" Then

                    sb.AppendLine("Waypoint" & count & "=1," & wpt.PreviousWaypoint.Identifier)
                Else
                    If Not wpt.PreviousWaypoint.PreviousWaypoint Is Nothing Then
                        sb.AppendLine("Waypoint" & count & "=1," & wpt.PreviousWaypoint.PreviousWaypoint.Identifier)
                    End If
                End If

                sb.AppendLine("Waypoint" & count & "=1," & wpt.Identifier)

                count += 1
            End If

        Next

        Using sr As New StreamWriter(Filepath)
            sr.Write(sb.ToString)
            sr.Close()
        End Using

        PublishPhrase("Flight plan saved to " & Path.GetFileName(Filepath) & ".", Color.Aqua)

    End Sub

End Class
