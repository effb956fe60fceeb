' Builds a PMDG-style route text from the plan's departure airport, active route waypoints and
' destination airport in a StringBuilder, then writes it to FilePath in one step and announces the
' export. The waypoint count in the header has to match the number of waypoint blocks the loop
' writes, so the count and the loop skip the same empty-identifier waypoints.
Partial Public Class FltPlan

    Public Sub ExportToPMDG_Rte_File(FilePath As String)
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("VERSION:737-700-1" & modP2ADataGlobal.gAIRACCycle)
        sb.AppendLine("")

        'Add one for departure, one for destination
        Dim RouteHeadeNumberOfnWaypoints As Integer = ActiveRouteWpts.Count + 2
        ' Subtracts one for each waypoint with an empty identifier, as the loop
        ' below skips every such waypoint.
        RouteHeadeNumberOfnWaypoints = RouteHeadeNumberOfnWaypoints - ActiveRouteWpts.FindAll(Function(WpInList) WpInList.Identifier = "").Count

        ' Example: five route waypoints, one of them with an empty identifier, give 5 + 2 - 1 = 6.
        sb.AppendLine(RouteHeadeNumberOfnWaypoints.ToString)
        sb.AppendLine("")
        sb.AppendLine(DepartureAirportICAOCode)

        sb.AppendLine("TRANSION")
        sb.AppendLine("")
        sb.AppendLine("N" & ConvertPositionToPMDG(DepartureAirport.Position) & "," & DepartureAirport.ElevationFt)
        sb.AppendLine("END OF LISTING  ")

        sb.AppendLine("TRANSION")
        sb.AppendLine("END OF LISTING")
        sb.AppendLine("TRANSION")
        sb.AppendLine(DepartureAirport.ElevationFt.ToString)
        sb.AppendLine("SID")
        sb.AppendLine("END OF LISTING")
        sb.AppendLine("END OF LISTING")

        ' Each waypoint with an identifier is written as one block: the identifier, a transition
        ' keyword, the airway to the next waypoint, its position with the target altitude, and
        ' three END OF LISTING lines.
        For i = 0 To ActiveRouteWpts.Count - 1

            If ActiveRouteWpts(i).Identifier <> "" Then

                Dim wmdg As FPWpt = ActiveRouteWpts(i)

                Dim RouteStringViaToNextWaypoint As String = ""

                ' The airway comes from the next waypoint's Via, which names the leg leading into
                ' it. The last waypoint gets an empty airway line.
                If i + 1 < ActiveRouteWpts.Count Then
                    If ActiveRouteWpts(i + 1).Via.ToUpper = "" Then 'should never be the case
                        RouteStringViaToNextWaypoint = ""
                    Else
                        RouteStringViaToNextWaypoint = ActiveRouteWpts(i + 1).Via
                    End If
                End If

                ' A direct leg is written as an empty airway line.
                If RouteStringViaToNextWaypoint = "DRCT" Then RouteStringViaToNextWaypoint = ""

                sb.AppendLine(wmdg.Identifier)

                ' Airport waypoints get the same TRANSION keyword as the departure block, and all
                ' other waypoints get TRANSITION.
                If wmdg.Type = FPWaypointType.Airport Then
                    sb.AppendLine("TRANSION")
                Else
                    sb.AppendLine("TRANSITION")
                End If

                sb.AppendLine(RouteStringViaToNextWaypoint)

                sb.AppendLine("N" & ConvertPositionToPMDG(wmdg.Position) & "," & wmdg.TargetAltitude)
                sb.AppendLine("END OF LISTING")
                sb.AppendLine("END OF LISTING")
                sb.AppendLine("END OF LISTING")

            End If

        Next

        sb.AppendLine(DestinationAirportICAOCode)
        sb.AppendLine("TRANSION")
        sb.AppendLine("SID")
        sb.AppendLine("N" & ConvertPositionToPMDG(DestinationAirport.Position) & "," & DestinationAirport.ElevationFt)
        sb.AppendLine("END OF LISTING  ")
        sb.AppendLine("END OF LISTING")
        sb.AppendLine("END OF LISTING")
        sb.AppendLine("STAR")
        sb.AppendLine(DestinationAirport.ElevationFt.ToString)
        sb.AppendLine("SID")
        sb.AppendLine("END OF LISTING")
        sb.AppendLine("END OF LISTING")

        sb.AppendLine("")

        ' The file is opened only after the whole text is built, so an error while building leaves
        ' FilePath untouched. An existing file there is overwritten.
        Using outfile As New System.IO.StreamWriter(FilePath)
            outfile.Write(sb.ToString)
            outfile.Close()
        End Using

        ' This is reached only when the write succeeds, because a write exception propagates to
        ' the caller.
        PublishPhrase("Exported flight plan to " & System.IO.Path.GetFileName(FilePath) & ".", Drawing.Color.Aqua)

    End Sub


End Class
