' Writes the flight plan's route to a text file made of bracketed sections holding key=value
' lines. ExportToFlt1File copies Me.Route, filters the copy, then walks the same filtered list
' twice: the first pass writes a waypoint list with positions, and the second writes per-waypoint
' type and region entries, so both sections show the same waypoints in the same order. The whole
' text is built in a StringBuilder, written to disk in one step, then announced through
' PublishPhrase. GetAltitudeConstraintString is a separate lookup from constraint kinds to short
' text tokens.
Imports System.IO
Imports System.Text

Partial Public Class FltPlan

    Public Sub ExportToFlt1File(ByVal FilePath As String)
        Dim sb As New StringBuilder

        sb.AppendLine("[Flight Plan]")
        sb.AppendLine("FormatVersion=3")
        ' The timestamp is UTC, but ToString uses the current culture's date format, so its layout
        ' differs between machines.
        sb.AppendLine("DateCreated=" & Now.ToUniversalTime.ToString & "")
        sb.AppendLine("")

        Dim NumWaypoints As Integer
        ' Filtering happens on this copy, so the RemoveAll calls below never change Me.Route
        ' itself.
        Dim _Waypoints As New List(Of FPWpt)

        _Waypoints.AddRange(Me.Route)

        ' EXCLUDE
        NumWaypoints = _Waypoints.RemoveAll(Function(x) x.Type = FPWaypointType.TERP_Leg)

        ' With gExportSIDSTARWaypoints off, every SID and STAR waypoint is dropped. With it on,
        ' those stay, but every waypoint with a speed constraint and every approach waypoint is
        ' dropped instead.
        If Not gExportSIDSTARWaypoints Then
            _Waypoints.RemoveAll(Function(x) ((x.ProcedureType = FPWaypointProcedureType.SID Or x.ProcedureType = FPWaypointProcedureType.STAR)))
        Else
            Dim NumSIDSTARWaypointsRemoved = _Waypoints.RemoveAll(Function(x) (x.SpeedConstraintType <> FPWaypointSpeedConstraintType.NONE Or x.ProcedureType = FPWaypointProcedureType.Approach))
        End If

        ' First pass: one [WaypointsList] block per remaining waypoint, holding its identifier,
        ' type name, region and position.
        For Each _Waypoint As FPWpt In _Waypoints
            sb.AppendLine("[WaypointsList]")
            sb.AppendLine("Ident=" & _Waypoint.Identifier & ",")
            Dim WptRegion As String = ""
            Dim strType As String
            ' Each case reads CountryCode late-bound from Tag, so Tag must be the matching navaid
            ' object for that waypoint type.
            Select Case _Waypoint.Type
                Case FPWaypointType.Airport
                    strType = "Airports"
                    WptRegion = _Waypoint.Tag.CountryCode
                Case FPWaypointType.Runway
                    strType = "Airports"
                    ' A runway's region comes from its parent airport. If Tag is neither a Runway
                    ' nor an Airport, the identifier is looked up as an airport, and the region
                    ' stays empty when nothing is found.
                    If TypeOf (_Waypoint.Tag) Is Runway Then
                        WptRegion = _Waypoint.Tag.Airport.CountryCode
                    ElseIf TypeOf (_Waypoint.Tag) Is Airport Then
                        WptRegion = _Waypoint.Tag.CountryCode
                    Else
                        Dim ap As Airport = FlightData.GetAirport(_Waypoint.Identifier, False, True)
                        If Not ap Is Nothing Then
                            WptRegion = ap.CountryCode
                        End If
                    End If
                Case FPWaypointType.VOR
                    strType = "VORs"
                    WptRegion = _Waypoint.Tag.CountryCode
                Case FPWaypointType.NDB
                    strType = "NDBs"
                    WptRegion = _Waypoint.Tag.CountryCode
                Case FPWaypointType.NavFix
                    strType = "Intersections"
                    WptRegion = _Waypoint.Tag.CountryCode
                ' The region comes from the start fix if one is set, otherwise from the end fix.
                ' It stays empty when neither resolves to a NavFix.
                Case FPWaypointType.TERP_Leg
                    Dim tf As NavFix = Nothing
                    If Not _Waypoint.Tag.StartFix Is Nothing Then
                        tf = FlightData.GetNavFixByID(_Waypoint.Tag.StartFix)
                    ElseIf Not _Waypoint.Tag.EndFix Is Nothing Then
                        tf = FlightData.GetNavFixByID(_Waypoint.Tag.EndFix)
                    End If
                    If Not tf Is Nothing Then
                        WptRegion = tf.CountryCode
                    End If
                    strType = "Intersections"
                ' Any other waypoint type is exported as an intersection with an empty region.
                Case Else
                    strType = "Intersections"
            End Select
            sb.AppendLine("Type=" & strType & ",")
            sb.AppendLine("RegionCode=" & WptRegion & ",")
            ' The invariant culture keeps a dot as the decimal separator. For example, 51.5 is
            ' written as "51.5" rather than "51,5" on a German-culture machine, which would
            ' otherwise clash with the comma between latitude and longitude.
            sb.AppendLine("Waypoint=" & Convert.ToString(_Waypoint.Position.Latitude, Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(_Waypoint.Position.Longitude, Globalization.CultureInfo.InvariantCulture) & "")
            sb.AppendLine("")

            sb.AppendLine("")
        Next

        sb.AppendLine("[Flight Plan.FPLTitle]")
        sb.AppendLine("")
        sb.AppendLine("TITLE=" & Me.Name & ",")

        sb.AppendLine("")

        ' Second pass over the same list. Its type and region mapping repeats the first pass, so
        ' any change to one must be made to both or the two sections will disagree.
        For Each _Waypoint1 As FPWpt In _Waypoints

            Dim WptRegion1 As String = ""
            Dim strType1 As String
            Select Case _Waypoint1.Type
                Case FPWaypointType.Airport
                    strType1 = "Airports"
                    WptRegion1 = _Waypoint1.Tag.CountryCode
                Case FPWaypointType.Runway
                    strType1 = "Airports"
                    If TypeOf (_Waypoint1.Tag) Is Runway Then
                        WptRegion1 = _Waypoint1.Tag.Airport.CountryCode
                    ElseIf TypeOf (_Waypoint1.Tag) Is Airport Then
                        WptRegion1 = _Waypoint1.Tag.CountryCode
                    Else
                        Dim ap As Airport = FlightData.GetAirport(_Waypoint1.Identifier, False, True)
                        If Not ap Is Nothing Then
                            WptRegion1 = ap.CountryCode
                        End If
                    End If
                Case FPWaypointType.VOR
                    strType1 = "VORs"
                    WptRegion1 = _Waypoint1.Tag.CountryCode
                Case FPWaypointType.NDB
                    strType1 = "NDBs"
                    WptRegion1 = _Waypoint1.Tag.CountryCode
                Case FPWaypointType.NavFix
                    strType1 = "Intersections"
                    WptRegion1 = _Waypoint1.Tag.CountryCode
                Case FPWaypointType.TERP_Leg
                    Dim tf As NavFix = Nothing
                    If Not _Waypoint1.Tag.StartFix Is Nothing Then
                        tf = FlightData.GetNavFixByID(_Waypoint1.Tag.StartFix)
                    ElseIf Not _Waypoint1.Tag.EndFix Is Nothing Then
                        tf = FlightData.GetNavFixByID(_Waypoint1.Tag.EndFix)
                    End If
                    If Not tf Is Nothing Then
                        WptRegion1 = tf.CountryCode
                    End If
                    strType1 = "Intersections"
                Case Else
                    strType1 = "Intersections"
            End Select

            sb.AppendLine("[Flight Plan.Waypoint]")

            sb.AppendLine("Ident=" & _Waypoint1.Identifier & "")
            sb.AppendLine("WptType=" & strType1 & "")
            sb.AppendLine("WptRegion=" & WptRegion1 & "")

            sb.AppendLine("")
        Next

        sb.AppendLine("")
        sb.AppendLine("[Flight Plan]")

        ' Passing False overwrites any existing file. The text is encoded as single-byte Latin-1,
        ' so identifiers or titles outside that character set cannot be kept as written.
        Using writer As New StreamWriter(FilePath, False, Encoding.GetEncoding("iso-8859-1"))
            writer.Write(sb.ToString)
            writer.Close()
        End Using
        ' Only the file name is shown in the message, not the full path.
        PublishPhrase("Exported to FLT file, " & Path.GetFileName(FilePath) & "", Color.Aqua)

    End Sub

    ''' <summary>
    ''' Plain and ATC variants of each constraint map to the same token.
    ''' </summary>
    Private Function GetAltitudeConstraintString(Constraint As AltitudeConstraint) As String

        Select Case Constraint
            Case AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude
                Return "altitude1;"
            Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude
                Return "@"
            Case AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_BelowAltitude
                Return "post"
            Case AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2
                Return "altitude-between"
        End Select

        ' Any constraint kind not listed above, such as a "none" value, yields Nothing, so callers
        ' must handle a missing token.
        Return Nothing
    End Function

End Class
