' Builds a single space-separated route line and writes it to a file. The line runs from the
' departure identifier through the SID fixes, the en-route waypoints with their airways or DCT
' joins, and the STAR and approach fixes, to the destination. All text goes into one
' StringBuilder. Later stages check what earlier ones wrote, using EndsWith or Contains, to avoid
' repeating a fix or a DCT token, so the order of the blocks matters. gExportSIDSTARAppr turns
' procedure output on. gExportSIDSTARWaypoints chooses between listing every procedure fix and
' writing only one transition fix.
Imports System.Text
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

Partial Public Class FltPlan

#Region " Flight Plan "

#Region " File Stuff "

    Public Sub ExportToXFMCString(FilePath As String)
        ' With fewer than two route entries nothing is written and no message is published.
        If (Route.Count >= 2) Then
            Dim str As New StringBuilder
            ' Try to add in SID
            If New FPWaypointType() {FPWaypointType.Runway, FPWaypointType.Airport}.Contains(Route(0).Type) Then
                ' The departure identifier leads the line only when the first route entry is a
                ' runway or airport.
                str.Append(Route(0).Identifier & " ")
            End If
            If ActiveSIDPlan IsNot Nothing Then
                If gExportSIDSTARAppr Then
                    If gExportSIDSTARWaypoints Then
                        For Each w As FPWpt In ActiveSIDPlan.ActiveWaypoints
                            ' The duplicate test is a substring search over the whole text so far,
                            ' so a fix whose identifier appears inside an earlier token is also
                            ' skipped. Fixes that GetNavFix cannot resolve are dropped.
                            If Not str.ToString.Contains(w.Identifier) Then
                                Dim m = FlightData.GetNavFix(w.Identifier, "")
                                If m IsNot Nothing Then
                                    str.Append("DCT " & w.Identifier & " ")
                                End If
                            End If
                        Next
                    Else
                        str.Append("DCT ")
                        ' Only the SID's final fix is written, and not when it matches the
                        ' departure identifier already at the start.
                        If ActiveSIDPlan.ActiveWaypoints.Last.Identifier <> Route(0).Identifier Then
                            str.AppendFormat(ActiveSIDPlan.ActiveWaypoints.Last.Identifier & " ")
                        End If
                    End If
                End If
            End If

            Dim lastVia As String = ""
            Dim lastWP As String = ""
            ' Now add in the actual fligh plan
            For i = 0 To ActiveRouteWpts.Count - 1
                Dim wpt As FPWpt = ActiveRouteWpts(i)
                If i = 0 Then
                    ' Skips the first route waypoint when the text already ends with it, for
                    ' example when the departure identifier or the SID's last fix was just
                    ' written.
                    If str.ToString.EndsWith(wpt.Identifier & " ") Then
                        Continue For
                    End If
                End If
                ' Discontinuity markers never reach the output.
                If wpt.Identifier = "Discontinuity" Then
                    Continue For
                End If
                ' Every DCT leg, in either branch, appends "DCT " and clears lastVia. A later
                ' airway leg therefore writes its airway name again, even if it matches the one
                ' before the DCT.
                If wpt.Via = "DCT" AndAlso Not str.ToString.Contains("Discontinuity") Then
                    If ActiveSIDPlan IsNot Nothing Then
                        If Not gExportSIDSTARWaypoints Then
                            str.Append("DCT ")
                        Else
                            str.Append("DCT ")
                        End If
                    Else
                        str.Append("DCT ")
                    End If
                    lastVia = ""
                ElseIf wpt.Via = "DCT" Then
                    str.Append("DCT ")
                    lastVia = ""
                Else
                    ' When the text already ends in "DCT ", the airway name is not written and
                    ' lastVia is cleared.
                    If str.ToString.EndsWith("DCT ") Then
                        lastVia = ""
                    ElseIf Not String.IsNullOrEmpty(wpt.Via) AndAlso (lastVia = "" OrElse lastVia <> wpt.Via) AndAlso wpt.Via <> "DCT" AndAlso Not wpt.Via.Contains("Discontinuity") Then
                        ' A new airway name is written once. Later waypoints on the same airway
                        ' fall to the next branch, which removes the previous waypoint so only the
                        ' airway's exit fix remains. Example: "J1 ABC " followed by DEF on J1
                        ' becomes "J1 " before DEF is appended, giving "J1 DEF ".
                        str.Append(wpt.Via.Trim() & " ")
                        lastVia = wpt.Via.Trim()
                    ElseIf lastWP <> "" AndAlso lastVia = wpt.Via Then
                        ' If the previous waypoitn is still the same airway then make sure it is ok.
                        If str.ToString.EndsWith(" " & lastWP & " ") Then str.Remove(str.Length - lastWP.Length - 1, lastWP.Length + 1) ' Remove it
                    ElseIf gExportSIDSTARWaypoints Then
                        ' Make sure everything is delimited
                        str.Append("DCT ")
                    End If
                End If

                ' lastWP is updated even when the type switch below writes nothing for this
                ' waypoint.
                lastWP = wpt.Identifier
                Select Case wpt.Type
                    Case FPWaypointType.Airport
                        str.Append(wpt.Identifier & " ")
                    Case FPWaypointType.NDB
                        str.Append(wpt.Identifier & " ")
                    Case FPWaypointType.VOR
                        str.Append(wpt.Identifier & " ")
                    Case FPWaypointType.TERP_Leg
                        ' TERP legs and the named waypoint types are written only when
                        ' GetNearestNavFix finds a fix for them. Types not listed in this switch
                        ' are never written.
                        Dim NF = FlightData.GetNearestNavFix(wpt.Identifier, wpt.Position)
                        If NF IsNot Nothing Then
                            Select Case NF.Type
                                Case NavFixType.Airport
                                    str.Append(wpt.Identifier & " ")
                                Case NavFixType.VOR
                                    str.Append(wpt.Identifier & " ")
                                Case NavFixType.NDB
                                    str.Append(wpt.Identifier & " ")
                                Case Else
                                    str.Append(wpt.Identifier & " ")
                            End Select
                        End If
                    Case FPWaypointType.Waypoint, FPWaypointType.Named, FPWaypointType.Terminal_Waypoint
                        Dim wp = FlightData.GetNearestNavFix(wpt.Identifier, wpt.Position)
                        If wp IsNot Nothing Then
                            str.Append(wpt.Identifier & " ")
                        End If
                    Case FPWaypointType.Runway
                        str.Append(wpt.Identifier & " ")
                End Select
            Next
            ' Now try to add in STAR
            If ActiveSTARPlan IsNot Nothing Then
                If gExportSIDSTARAppr Then
                    If gExportSIDSTARWaypoints Then
                        For Each w As FPWpt In ActiveSTARPlan.ActiveWaypoints
                            ' Compares against the trimmed text so a STAR fix is not repeated
                            ' right after the same fix.
                            If Not str.ToString.Trim().EndsWith(w.Identifier) Then
                                If w.Identifier <> "Discontinuity" Then
                                    str.Append("DCT " & w.Identifier & " ")
                                End If
                            End If
                        Next
                    Else
                        ' Without per-fix output, only the STAR's first fix is written, followed
                        ' by a DCT that leads to the destination.
                        If Not str.ToString.EndsWith(ActiveSTARPlan.ActiveWaypoints.First.Identifier & " ") Then
                            str.Append("DCT " & ActiveSTARPlan.ActiveWaypoints.First.Identifier & " ")
                        End If
                        str.Append("DCT ")
                    End If
                End If
            End If

            ' Now try to add in the Approach
            If ActiveApproachPlan IsNot Nothing AndAlso gExportSIDSTARAppr Then
                If gExportSIDSTARWaypoints Then
                    For Each w As FPWpt In ActiveApproachPlan.ActiveWaypoints
                        str.Append("DCT " & w.Identifier & " ")
                    Next
                End If
            Else
                ' Reached when there is no approach or procedure export is off, and guarantees a
                ' trailing DCT before the destination.
                If Not str.ToString.EndsWith("DCT ") Then str.Append("DCT ")
            End If
            ' The destination is appended without a trailing space, and only when the last route
            ' entry is a runway or airport. It is left out when approach fixes were listed.
            If ActiveApproachPlan Is Nothing OrElse Not gExportSIDSTARWaypoints Then
                If Route.Last.Type = FPWaypointType.Runway Then
                    str.Append(Route.Last.Identifier)
                ElseIf Route.Last.Type = FPWaypointType.Airport Then
                    str.Append(Route.Last.Identifier)
                End If
            End If
            ' A StreamWriter opened with only a path overwrites any existing file.
            Using sw As New IO.StreamWriter(FilePath)
                sw.Write(str.ToString)
                sw.Close()
            End Using
            PublishPhrase("Flight Plan " & IO.Path.GetFileName(FilePath) & " Saved", Color.Aqua)
        End If
    End Sub

#End Region

#End Region

End Class
