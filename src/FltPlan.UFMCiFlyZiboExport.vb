' Writes the current flight plan to disk in three flight-management route formats: a UFMC list, an
' iFly route file and a Zibo route string. Each export builds its whole output in memory from the
' same members: the departure and destination codes, the active SID, STAR and approach plans and
' ActiveRouteWpts. The global gExportSIDSTARAppr decides whether procedure names or waypoints are
' included, and gExportSIDSTARWaypoints picks between full procedure waypoint lists and DCT jumps.
' Each method then overwrites the file at the given path and announces the save through
' PublishPhrase.
Imports System.IO
Imports System.Text
Partial Public Class FltPlan

    Public Sub ExportToUFMCFormat(ByVal FilePath As String)
        ' Route is only checked here for two or more entries; the list itself is built from
        ' ActiveRouteWpts and the procedure plans.
        If Route.Count < 2 Then Exit Sub
        ' Tokens are collected in order and later written one per line, so their order is the
        ' order the UFMC file is read in.
        Dim UFMCWptsList As New List(Of String)
        UFMCWptsList.Add(Me.DepartureAirportICAOCode)
        UFMCWptsList.Add(Me.DestinationAirportICAOCode)

        ' SIDs
        If Me.ActiveSIDPlan IsNot Nothing AndAlso gExportSIDSTARAppr Then
            If Not String.IsNullOrEmpty(Me.ActiveSIDPlan.Name) Then
                UFMCWptsList.Add(Me.ActiveSIDPlan.Name)
                ' The SID's enroute transition name is only added after a non-empty SID name, so a
                ' transition never appears on its own.
                If Me.ActiveSIDPlan.EnrouteTransitionSID IsNot Nothing Then
                    UFMCWptsList.Add(Me.ActiveSIDPlan.EnrouteTransitionSID.Name)
                End If
            End If
        End If

        ' Export Route Waypoints
        ' UFMC Doesn't use Via for FIXED Routes.. use "DIRECT"
        Dim LastVia As String = ""
        Dim NumWpts As Integer = Me.ActiveRouteWpts.Count - 1
        Dim w As FPWpt
        For i = 0 To NumWpts
            w = Me.ActiveRouteWpts(i)
            ' A DIRECT leg is written as the DIRECT keyword followed by the fix it goes to.
            If w.Via = "DIRECT" Then
                UFMCWptsList.Add("DIRECT")
                UFMCWptsList.Add(w.Identifier.Trim)
            ElseIf Not (String.IsNullOrEmpty(w.Via)) Then
                If LastVia <> "" Then
                    If LastVia = w.Via Then Continue For
                End If
                UFMCWptsList.Add(w.Via.Trim)
                LastVia = w.Via.Trim
                ' Moves i forward through the run of waypoints on this airway, so that only its
                ' exit fix is written and the For loop carries on after the run. For example, with
                ' B, C and D on J1 and E DIRECT, i moves from 1 to 4, which is E.
                While Me.ActiveRouteWpts(i).Via = LastVia AndAlso i < NumWpts
                    i += 1
                End While
                ' The while loop stops one past the run unless the run reaches the final waypoint,
                ' so i is stepped back here. In the example, i goes from 4 back to 3 and D is
                ' written. If the route ends on J1, i stays at the last index.
                If i <> NumWpts OrElse Me.ActiveRouteWpts(i).Via <> LastVia Then i -= 1
                UFMCWptsList.Add(Me.ActiveRouteWpts(i).Identifier.Trim)
            End If
        Next

        ' STARs
        If Me.ActiveSTARPlan IsNot Nothing AndAlso gExportSIDSTARAppr Then
            If Not String.IsNullOrEmpty(Me.ActiveSTARPlan.EnrouteTransitionName) Then
                ' The DIRECT leg to the STAR transition is skipped when the route already ends on
                ' that fix, which stops the fix from being written twice. Last cannot fail here
                ' because the list always holds the two airport codes.
                If UFMCWptsList.Last <> Me.ActiveSTARPlan.EnrouteTransitionName Then
                    UFMCWptsList.Add("DIRECT")
                    UFMCWptsList.Add(Me.ActiveSTARPlan.EnrouteTransitionName)
                End If
            End If
            UFMCWptsList.Add(Me.ActiveSTARPlan.Name)
            UFMCWptsList.Add(Me.ActiveSTARPlan.RunwayName)
        End If

        ' Write to Disk
        Dim UFMCOutputString As New StringBuilder
        For Each s As String In UFMCWptsList
            UFMCOutputString.AppendLine(s)
        Next
        ' The -1 line comes after every token and marks the end of the UFMC list.
        UFMCOutputString.AppendLine("-1")
        Using sw As StreamWriter = New StreamWriter(FilePath)
            sw.Write(UFMCOutputString.ToString)
            sw.Close()
        End Using
        PublishPhrase("Disk file: " & Path.GetFileName(FilePath) & " was saved to disk.", Color.Aqua)
    End Sub

    Public Sub ExportToiFly_ROUTE(ByVal Filepath As String)
        ' "Aircraft\Needle\ROUTES\current.route"
        ' Example Content:
        ' I
        ' LIN
        ' 2000
        ' CLA
        ' AR 11 RW14R
        ' MOL MOL57A
        ' CARDY
        ' ENE
        ' ILS 13
        ' DATA
        ' INIT
        ' 0
        ' INITEND
        ' WAY
        ' 0
        ' LIN
        ' N45021.00
        ' E009151.00
        ' FIX

        Dim exportstring As New StringBuilder
        ' The four fixed header lines are joined with vbCrLf inside a single AppendLine.
        exportstring.AppendLine("I" & vbCrLf & "LIN" & vbCrLf & "2000" & vbCrLf & "CLA")
        exportstring.AppendLine("AR " & Me.DepartureAirportICAOCode)
        exportstring.AppendLine("MOL " & Me.DestinationAirportICAOCode)

        If Me.ActiveSIDPlan Is Nothing Then
            exportstring.AppendLine("ILS " & "")
        Else
            ' Runway names lose their RW prefix here, so RW14R is written as 14R.
            exportstring.AppendLine("ILS " & Me.ActiveSIDPlan.RunwayName.Replace("RW", ""))
        End If


        ' DEP and ARR are each written as a name line followed by a transition line, which is
        ' blank when there is no transition.
        If Me.ActiveSIDPlan Is Nothing OrElse Not gExportSIDSTARAppr Then
            exportstring.AppendLine("DEP ")
            exportstring.AppendLine("" & "")   ' Nothing.  We COULD look to see of there is an enrouteTransitionSID instead.
        Else
            exportstring.AppendLine("DEP " & Me.ActiveSIDPlan.Name)
            If String.IsNullOrEmpty(Me.ActiveSIDPlan.EnrouteTransitionName) Then
                exportstring.AppendLine("" & "")
            Else
                exportstring.AppendLine("" & Me.ActiveSIDPlan.EnrouteTransitionName)
            End If
        End If

        If Me.ActiveSTARPlan Is Nothing OrElse Not gExportSIDSTARAppr Then
            exportstring.AppendLine("ARR " & "")
            exportstring.AppendLine("" & "")
        Else
            exportstring.AppendLine("ARR " & Me.ActiveSTARPlan.Name)
            If String.IsNullOrEmpty(Me.ActiveSTARPlan.EnrouteTransitionName) Then
                exportstring.AppendLine("" & "")
            Else
                exportstring.AppendLine("" & Me.ActiveSTARPlan.EnrouteTransitionName)
            End If
        End If

        If Me.ActiveApproachPlan Is Nothing OrElse Not gExportSIDSTARAppr Then
            exportstring.AppendLine("STAR ")
        Else
            exportstring.AppendLine("STAR " & Me.ActiveApproachPlan.Name)
            If Me.ActiveApproachTransition Is Nothing Then
                exportstring.AppendLine("" & "")
            Else
                exportstring.AppendLine("" & Me.ActiveApproachTransition.Name)
            End If
        End If

        exportstring.AppendLine("")

        ' The counter starts at -1 and is raised for every waypoint, DISCO included, so each INITn
        ' number matches that waypoint's position in ActiveRouteWpts.
        Dim i As Integer = -1
        For Each w As FPWpt In Me.ActiveRouteWpts
            i += 1
            exportstring.AppendLine("INIT" & i.ToString.Trim & "=0")
            ' A DISCO waypoint still gets its INIT line but no waypoint block.
            If w.Identifier = "DISCO" Then
            Else
                ' Vias that are DIRECT or that contain TO or DC leave the WAY line empty; any
                ' other via is written as the airway name.
                If w.Via = "DIRECT" OrElse (w.Via.Contains("TO") OrElse w.Via.Contains("DC")) Then
                    exportstring.AppendLine("WAY ")
                Else
                    exportstring.AppendLine("WAY " & w.Via)
                End If
                exportstring.AppendLine("LIN " & w.Identifier)
                ' The N and E prefixes are fixed text placed before the raw Position values.
                exportstring.AppendLine("N" & w.Position.Latitude)
                exportstring.AppendLine("E" & w.Position.Longitude)
                exportstring.AppendLine("FIX")
                exportstring.AppendLine("")
                exportstring.AppendLine("")
                exportstring.AppendLine("")
                exportstring.AppendLine("")
                exportstring.AppendLine("")
                exportstring.AppendLine("")
            End If

        Next
        ' TERR 0 0 comes after the last waypoint block and ends the file.
        exportstring.AppendLine("TERR")
        exportstring.AppendLine("0")
        exportstring.AppendLine("0")

        Using w As StreamWriter = New StreamWriter(Filepath)
            w.Write(exportstring.ToString)
            w.Close()
        End Using
        PublishPhrase("Disk file: " & Path.GetFileName(Filepath) & " was saved to disk.", Color.Aqua)
    End Sub


    Public Sub ExportToTextString(ByVal FilePath As String)
        ' Sub to export to ZIBO Format Route Input file
        If Me.Route.Count < 2 Then Exit Sub

        Dim FMSRouteText As New StringBuilder

        '' Origin Airport or Runway
        If Me.ActiveSIDPlan Is Nothing OrElse Not gExportSIDSTARAppr Then
            ' The origin airport or runway is only written when no SID is exported, since
            ' otherwise the SID waypoints start the string.
            If Me.Route(0).Type = FPWaypointType.Runway Then
                FMSRouteText.Append(Me.Route(0).Identifier & " ")
            ElseIf Me.Route(0).Type = FPWaypointType.Airport Then
                FMSRouteText.Append(Me.Route(0).Identifier & " ")
            End If
        End If

        ' Export SID Waypoints
        If Me.ActiveSIDPlan IsNot Nothing AndAlso gExportSIDSTARAppr Then
            If gExportSIDSTARWaypoints Then
                For Each w As FPWpt In Me.ActiveSIDPlan.ActiveWaypoints
                    FMSRouteText.Append(w.Identifier & " ")
                Next
            Else
                FMSRouteText.Append("DCT ")
                ' Last fails on an empty sequence, so this branch needs the SID to have at least
                ' one active waypoint.
                FMSRouteText.AppendFormat(Me.ActiveSIDPlan.ActiveWaypoints.Last.Identifier & " ")
            End If
        End If


        ' Export Route Waypoints
        ' Zibo Doesn't use Via for FIXED Routes.. use "DCT"
        Dim LastVia As String = ""
        Dim LastWptIdentifier As String = ""
        For i As Integer = 0 To Me.ActiveRouteWpts.Count - 1
            Dim w As FPWpt = Me.ActiveRouteWpts(i)
            ' The first route waypoint is skipped when the SID output already ends with that fix,
            ' so the joining fix is not written twice.
            If i = 0 AndAlso FMSRouteText.ToString.EndsWith(w.Identifier & " ") Then Continue For
            If w.Identifier = "DISCO" Then Continue For
            ' A DCT is only added for the first DIRECT leg when no " DCT " is in the text yet and
            ' SID waypoints are not being exported; the two inner branches behave the same way.
            ' Every later DIRECT leg always gets a DCT.
            If w.Via = "DIRECT" AndAlso Not FMSRouteText.ToString.Contains(" DCT ") Then
                If Me.ActiveSIDPlan IsNot Nothing AndAlso Not gExportSIDSTARWaypoints Then
                    FMSRouteText.Append("DCT ")
                Else
                    If Not gExportSIDSTARWaypoints Then FMSRouteText.Append("DCT ")
                End If
                LastVia = ""
            ElseIf w.Via = "DIRECT" Then
                FMSRouteText.Append("DCT ")
                LastVia = ""
            Else
                Dim ViaAdded As Boolean = False
                If Not String.IsNullOrEmpty(w.Via) Then
                    ' An airway name is only written when it differs from the previous via, so
                    ' consecutive legs on the same airway share a single name.
                    If LastVia = "" OrElse LastVia <> w.Via Then
                        If w.Via <> "DIRECT" Then
                            FMSRouteText.Append(w.Via.Trim & " ")
                            LastVia = w.Via.Trim()
                            ViaAdded = True
                        End If
                    End If
                End If
                ' On a repeated airway the identifier written for the previous waypoint is
                ' removed, so only the latest fix is kept after the airway name. For example, J1 A
                ' then J1 B gives J1 B, and after C it gives J1 C.
                If Not ViaAdded AndAlso LastWptIdentifier <> "" Then
                    If LastVia = w.Via Then
                        FMSRouteText.Replace(LastWptIdentifier & " ", "")
                    End If
                End If

            End If
            ' LastWptIdentifier is set before the navfix lookup, so it changes even when a
            ' waypoint is later dropped.
            LastWptIdentifier = w.Identifier
            Select Case (w.Type)
                Case FPWaypointType.Airport
                    FMSRouteText.Append(w.Identifier & " ")
                Case FPWaypointType.NDB
                    FMSRouteText.Append(w.Identifier & " ")
                Case FPWaypointType.VOR
                    FMSRouteText.Append(w.Identifier & " ")
                Case FPWaypointType.TERP_Leg
                    ' Terminal-leg and named waypoints are only written if GetNearestNavFix
                    ' returns a fix; otherwise the waypoint is left out. Every navfix type found
                    ' writes the same identifier.
                    Dim nf As NavFix = FlightData.GetNearestNavFix(w.Identifier, w.Position)
                    If nf Is Nothing Then Continue For
                    If nf.Type = NavFixType.LatLonWpt Then
                        FMSRouteText.Append(w.Identifier & " ")
                    ElseIf nf.Type = NavFixType.TF_Leg Then
                        FMSRouteText.Append(w.Identifier & " ")
                    ElseIf nf.Type = NavFixType.DF_Leg Then
                        FMSRouteText.Append(w.Identifier & " ")
                    Else
                        FMSRouteText.Append(w.Identifier & " ")
                    End If
                Case FPWaypointType.Waypoint, FPWaypointType.Terminal_Waypoint, FPWaypointType.Named
                    Dim nf As NavFix = FlightData.GetNearestNavFix(w.Identifier, w.Position)
                    If nf Is Nothing Then Continue For
                    FMSRouteText.Append(w.Identifier & " ")

                Case FPWaypointType.Runway
                    FMSRouteText.Append(w.Identifier & " ")
            End Select
        Next

        ' Export Arrival Waypoints
        If Me.ActiveSTARPlan IsNot Nothing AndAlso gExportSIDSTARAppr Then
            If gExportSIDSTARWaypoints Then
                For Each w As FPWpt In Me.ActiveSTARPlan.ActiveWaypoints
                    ' STAR waypoints that repeat the fix the string already ends with are skipped,
                    ' and so are DISCO entries.
                    If FMSRouteText.ToString.Trim.EndsWith(w.Identifier) Then
                        Continue For
                    Else
                        If w.Identifier = "DISCO" Then Continue For
                        FMSRouteText.Append(w.Identifier & " ")
                    End If
                Next
            Else
                ' When STAR waypoints are not exported, the string jumps DCT to the STAR's first
                ' fix unless it already ends there, then adds a trailing DCT toward the
                ' destination.
                If Not FMSRouteText.ToString.EndsWith(Me.ActiveSTARPlan.ActiveWaypoints.First.Identifier & " ") Then
                    FMSRouteText.Append("DCT " & Me.ActiveSTARPlan.ActiveWaypoints.First.Identifier & " ")
                End If
                FMSRouteText.Append("DCT ")
            End If
        End If

        ' Export Approach Wpts if we have an Approach Plan
        If Me.ActiveApproachPlan IsNot Nothing AndAlso gExportSIDSTARAppr Then
            If gExportSIDSTARWaypoints Then
                For Each w As FPWpt In Me.ActiveApproachPlan.ActiveWaypoints
                    FMSRouteText.Append(w.Identifier & " ")
                Next
            End If

        Else
            ' This DCT comes before the destination identifier that the next block writes when
            ' there is no approach to export.
            If gExportSIDSTARWaypoints Then FMSRouteText.Append("DCT ")
        End If


        ' Arrival Airport or Runway
        If Me.ActiveApproachPlan Is Nothing OrElse Not gExportSIDSTARAppr Then
            ' The destination is written with no trailing space and only when it is an airport or
            ' runway, so the string ends with the destination code.
            If Me.Route.Last.Type = FPWaypointType.Runway Then
                FMSRouteText.Append(Me.Route.Last.Identifier)
            ElseIf Me.Route.Last.Type = FPWaypointType.Airport Then
                FMSRouteText.Append(Me.Route.Last.Identifier)
            End If
        End If

        Using w As StreamWriter = New StreamWriter(FilePath)
            w.Write(FMSRouteText.ToString)
            w.Close()
        End Using
        PublishPhrase("Disk file: " & Path.GetFileName(FilePath) & " was saved to disk.", Color.Aqua)

    End Sub

End Class
