' Builds a flight-plan text file from the plan's Route and then announces the export through
' PublishPhrase. While the lines are built, the thread culture is set to invariant, and a Finally
' block restores it before the file is written. The global gExportSIDSTARWaypoints flag chooses
' between two passes. One keeps every point except TOD and skips a point whose identifier equals
' its PreviousWaypoint's. The other keeps only a fixed set of waypoint types. In both passes the
' point's type picks the line keyword, sometimes with a nav-fix lookup through FlightData, and
' GetFixName names the generic FIX lines.
Imports System.Data.Entity.Spatial
Imports GMap.NET
Imports System.ServiceModel
Imports System.IO
Imports System.Text
Imports System.Runtime.Serialization.Json
Imports System.Security.Cryptography

Partial Public Class FltPlan

#Region "Export Functions"
    ''' <summary>
    ''' FilePath goes straight to a StreamWriter, so any file already at that path is replaced. An
    ''' empty Route still produces the header lines and the closing CYCLE line.
    ''' </summary>
    Public Sub ExportToXPlaneFMSFile(FilePath As String)

        Dim sb As New StringBuilder
        ' The caller's culture is saved here because the thread culture is shared with other code
        ' on the same thread. It must be put back after the invariant-culture number formatting is
        ' done.
        Dim _culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Try

        ' These header lines are fixed text and are written the same for every route, but for
        ' the departure airport, which is the plan's own.
        sb.AppendLine("I")
        sb.AppendLine("1100 Version")
        sb.AppendLine("CYCLE 1910")
        sb.AppendLine("ADEP " & Me.DepartureAirportICAOCode)

        Dim _waypoints As List(Of FPWpt)

        ' With the flag set, SID/STAR detail points are exported as well. Only the top-of-descent
        ' marker is dropped, and repeated identifiers are collapsed.
        If gExportSIDSTARWaypoints Then
            ' ToList takes a snapshot of the filtered route, so the loop below walks a fixed list
            ' in route order.
            _waypoints = Me.Route.Where(Function(x) Not x.Type = FPWaypointType.TOD).Select(Function(wp) wp).ToList

            For Each wp In _waypoints
                ' A point is written only when it has no PreviousWaypoint or its identifier
                ' differs from that waypoint's. For example, a route ABC, ABC, DEF writes ABC once
                ' and then DEF.
                If wp.PreviousWaypoint Is Nothing OrElse Not wp.Identifier = wp.PreviousWaypoint.Identifier Then
                    Select Case wp.Type
                        Case FPWaypointType.Airport
                            Dim _ident As String = wp.Identifier
                            ' Only when the identifier contains one of the listed substrings and
                            ' also begins with an underscore is the first character removed. For
                            ' example, "_APT_X" becomes "APT_X". Otherwise the identifier is
                            ' written unchanged.
                            If StringContainsOneOf(_ident, {"CYCLE 1910", "APT_", "NDB_", "VOR_", "FIX_", "WPT_", "ADEP LSZH", "RWY_", "ILS_", "MSA_"}.ToList) Then
                                If _ident.StartsWith("_") Then
                                    _ident = _ident.Remove(0, 1)
                                End If
                            End If
                            ' Each point line is "KEYWORD ident,altitude,latitude,longitude". A
                            ' VOR named ABC at 5000, 47.5, 8.5 gives "VOR ABC,5000,47.5,8.5". The
                            ' numbers are joined with the invariant culture's formatting, so the
                            ' decimal separator is always a point.
                            sb.AppendLine("DESRWY " & _ident & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                        Case FPWaypointType.NDB
                            sb.AppendLine("NDB " & wp.Identifier & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                        Case FPWaypointType.VOR
                            sb.AppendLine("VOR " & wp.Identifier & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                        Case FPWaypointType.Unknown, FPWaypointType.UserDefined, FPWaypointType.TOD
                            ' FIX lines take their name from GetFixName instead of wp.Identifier,
                            ' so a point with no usable identifier still gets a name.
                            Dim ident As String = GetFixName(wp)
                            sb.AppendLine("FIX " & ident & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                        Case FPWaypointType.TERP_Leg
                            ' NavFix_Id is nullable. When it has no value, this comparison yields
                            ' Nothing, which If treats as False, so the nav-fix lookup branch
                            ' runs.
                            If wp.NavFix_Id = 0 Then
                                Dim ident As String = GetFixName(wp)
                                sb.AppendLine("FIX " & ident & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                            Else
                                ' The lookup uses both identifier and position, so the nav fix
                                ' nearest this point is chosen when several share a name. The
                                ' found fix's type then picks the keyword, while the identifier
                                ' and coordinates still come from the waypoint.
                                Dim _nf = FlightData.GetNearestNavFix(wp.Identifier, wp.Position)
                                If _nf IsNot Nothing Then
                                    Select Case _nf.Type
                                        Case NavFixType.Runway
                                            sb.AppendLine("DESRWY " & wp.Identifier & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                                        Case NavFixType.NDB
                                            sb.AppendLine("NDB " & wp.Identifier & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                                        Case NavFixType.VOR
                                            sb.AppendLine("VOR " & wp.Identifier & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                                        ' Any nav-fix type other than runway, NDB or VOR is
                                        ' written with the WPT keyword.
                                        Case Else
                                            sb.AppendLine("WPT " & wp.Identifier & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                                    End Select
                                Else
                                    ' No nav fix was found for this identifier and position, so
                                    ' the point falls back to a named FIX line.
                                    Dim ident As String = GetFixName(wp)
                                    sb.AppendLine("FIX " & ident & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                                End If
                            End If
                        Case FPWaypointType.Waypoint, FPWaypointType.Terminal_Waypoint, FPWaypointType.Named
                            ' For these types, whether a fix is found decides only between WPT and
                            ' FIX. The fix's own type is not consulted, so a match of any kind
                            ' gives a WPT line.
                            Dim _nf = FlightData.GetNearestNavFix(wp.Identifier, wp.Position)
                            If _nf IsNot Nothing Then
                                sb.AppendLine("WPT " & wp.Identifier & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                            Else
                                Dim ident As String = GetFixName(wp)
                                sb.AppendLine("FIX " & ident & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                            End If
                        Case FPWaypointType.Runway
                            sb.AppendLine("DESRWY " & wp.Identifier & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                        Case Else
                            Dim ident As String = GetFixName(wp)
                            sb.AppendLine("FIX " & ident & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                    End Select
                End If

            Next
        Else
            ' Without the flag, only this set of types is exported. TOD, Unknown and every type
            ' not listed are left out before the loop.
            _waypoints = Me.Route.Where(Function(x) x.Type = FPWaypointType.Airport OrElse
        x.Type = FPWaypointType.NDB OrElse
        x.Type = FPWaypointType.TERP_Leg OrElse
        x.Type = FPWaypointType.VOR OrElse
        x.Type = FPWaypointType.UserDefined OrElse
        x.Type = FPWaypointType.Waypoint OrElse
                 x.Type = FPWaypointType.Runway OrElse
        x.Type = FPWaypointType.NDB OrElse
                    x.Type = FPWaypointType.Terminal_Waypoint OrElse
                    x.Type = FPWaypointType.Named).Select(Function(wp) wp).ToList

            ' This pass has no check against PreviousWaypoint, so consecutive points with the same
            ' identifier each produce their own line.
            For Each wp In _waypoints
                Select Case wp.Type
                    Case FPWaypointType.Airport
                        Dim _ident As String = wp.Identifier
                        If StringContainsOneOf(_ident, {"CYCLE 1910", "APT_", "NDB_", "VOR_", "FIX_", "WPT_", "ADEP LSZH", "RWY_", "ILS_", "MSA_"}.ToList) Then
                            If _ident.StartsWith("_") Then
                                _ident = _ident.Remove(0, 1)
                            End If
                        End If
                        sb.AppendLine("DESRWY " & _ident & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                    Case FPWaypointType.NDB
                        sb.AppendLine("NDB " & wp.Identifier & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                    Case FPWaypointType.VOR
                        sb.AppendLine("VOR " & wp.Identifier & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                    Case FPWaypointType.Unknown, FPWaypointType.UserDefined
                        Dim ident As String = GetFixName(wp)
                        sb.AppendLine("FIX " & ident & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                    Case FPWaypointType.TERP_Leg
                        ' Here a missing NavFix_Id and a zero NavFix_Id are both treated as "no
                        ' nav fix". The point is written as a FIX line without any lookup.
                        If Not wp.NavFix_Id.HasValue OrElse wp.NavFix_Id = 0 Then
                            Dim ident As String = GetFixName(wp)
                            sb.AppendLine("FIX " & ident & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                        Else
                            Dim _nf = FlightData.GetNearestNavFix(wp.Identifier, wp.Position)
                            If _nf IsNot Nothing Then
                                Select Case _nf.Type
                                    Case NavFixType.Runway
                                        sb.AppendLine("DESRWY " & wp.Identifier & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                                    Case NavFixType.NDB
                                        sb.AppendLine("NDB " & wp.Identifier & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                                    Case NavFixType.VOR
                                        sb.AppendLine("VOR " & wp.Identifier & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                                    Case Else
                                        sb.AppendLine("WPT " & wp.Identifier & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                                End Select
                            Else
                                Dim ident As String = GetFixName(wp)
                                sb.AppendLine("FIX " & ident & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                            End If
                        End If
                    Case FPWaypointType.Waypoint, FPWaypointType.Terminal_Waypoint, FPWaypointType.Named
                        ' Same rule as the other pass: a nav-fix match gives WPT, and no match
                        ' gives a FIX line named by GetFixName.
                        Dim _nf = FlightData.GetNearestNavFix(wp.Identifier, wp.Position)
                        If _nf IsNot Nothing Then
                            sb.AppendLine("WPT " & wp.Identifier & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                        Else
                            Dim ident As String = GetFixName(wp)
                            sb.AppendLine("FIX " & ident & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                        End If
                    Case FPWaypointType.Runway
                        sb.AppendLine("DESRWY " & wp.Identifier & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                    Case Else
                        If wp.Type <> FPWaypointType.TOD Then
                            Dim ident As String = GetFixName(wp)
                            sb.AppendLine("FIX " & ident & "," & wp.TargetAltitude & "," & wp.Position.Latitude & "," & wp.Position.Longitude)
                        End If
                End Select

            Next
        End If

        ' The file ends with the same CYCLE line that appears in the header.
        sb.AppendLine("CYCLE 1910")
        Finally
            ' This runs even if building a line throws, so the caller's culture is always
            ' restored. An exception then leaves the method before any file is written.
            Threading.Thread.CurrentThread.CurrentCulture = _culture
        End Try

        ' The text is built completely in memory first and written in one call. A failure while
        ' building therefore leaves no partial file behind.
        Using _file As New StreamWriter(FilePath)
            _file.Write(sb.ToString)
            _file.Close()
        End Using

        ' The message shows only the file name, not the full path, in aqua.
        PublishPhrase("Flight plan exported to the XPLANE Directory as " & IO.Path.GetFileName(FilePath) & ".", Drawing.Color.Aqua)

    End Sub
#End Region


End Class
