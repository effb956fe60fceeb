' Builds a text flight-plan file from this plan and writes it to FilePath. Header lines come
' first, then the departure airport with its runway and optional SID lines, then the destination
' with its runway, STAR and approach lines, then a count line and one line per point. Route points
' are copied from ActiveRouteWpts into a local list, joined to the SID, STAR and approach
' waypoints when gExportSIDSTARAppr is set, and filtered before counting. The export can set
' DestinationAirport.IFRArrivalRunway, and it ends by calling PublishPhrase with the file name.
Partial Public Class FltPlan

    ''' <summary>
    ''' Expects DepartureAirport and DestinationAirport to be set, since their Position and
    ''' ElevationFt are read directly. When no SID is exported, the runway line reads
    ''' DepartureAirport.IFRDepartureRunway.Name.
    ''' </summary>
    Public Sub ExportToXPlane11FMSFile(ByVal FilePath As String)

        Dim msb As New System.Text.StringBuilder
        msb.AppendLine(mHStr("CF001317"))
        msb.AppendLine(mHStr("1101"))
        msb.AppendLine(mHStr("CYCLE") & modP2ADataGlobal.gAIRACCycle)
        ' Inserts and removals below act on this local list, so the ActiveRouteWpts collection
        ' itself is not reordered or shortened.
        Dim WptList As New List(Of FPWpt)
        WptList.AddRange(Me.ActiveRouteWpts)

        'Check if ICAO starts with a specific 1-letter region code
        Dim CleanDepICAO As String
        ' The first character is dropped only when the code both contains one of the ten listed
        ' strings and starts with the mHStr("7B120000") value. In every other case the code is
        ' used unchanged. CleanDepICAO is reused for the departure point line further down.
        If modP2ADataGlobal.StringContainsOneOf(Me.DepartureAirportICAOCode,
            New String() {mHStr("46BE1500"), mHStr("46DA1500"),
                          mHStr("46EA1500"), mHStr("46EB1500"),
                          mHStr("46EC1500"), mHStr("46ED1500"),
                          mHStr("46EE1500"), mHStr("46EF1500"),
                          mHStr("46FA1500"), mHStr("46F01500")}.ToList) Then
            If Me.DepartureAirportICAOCode.StartsWith(mHStr("7B120000")) Then
                CleanDepICAO = Me.DepartureAirportICAOCode.Remove(0, 1)
            Else
                CleanDepICAO = Me.DepartureAirportICAOCode
            End If
        Else
            CleanDepICAO = Me.DepartureAirportICAOCode
        End If

        msb.AppendLine(mHStr("19001400") & CleanDepICAO)

        ' SID lines need both a loaded SID and the global export flag. Otherwise only the
        ' airport's IFR departure runway is written.
        If Me.ActiveSIDPlan IsNot Nothing AndAlso modP2ADataGlobal.gExportSIDSTARAppr Then
            msb.AppendLine(mHStr("1A000800") & Me.ActiveSIDPlan.RunwayName)
            msb.AppendLine(mHStr("1A000700") & Me.ActiveSIDPlan.Name)
            If Not String.IsNullOrEmpty(Me.ActiveSIDPlan.EnrouteTransitionName) Then
                ' The transition line is written only when the transition name is non-empty and
                ' EnrouteTransitionSID is also present.
                If Me.ActiveSIDPlan.EnrouteTransitionSID IsNot Nothing Then 'het moet natuurlijk een SID ent zijn
                    msb.AppendLine(mHStr("1A000C00") & Me.ActiveSIDPlan.EnrouteTransitionName)
                End If
            End If
            ' Joins the SID to the route by Identifier alone. If the SID ends at ABC and the route
            ' starts at ABC, nothing is added. If the route starts at DEF, the list becomes ABC,
            ' DEF. ActiveWaypoints must be non-empty, because Last throws on an empty sequence.
            If WptList.Count = 0 OrElse
                WptList.First.Identifier <> Me.ActiveSIDPlan.ActiveWaypoints.Last.Identifier Then
                WptList.Insert(0, Me.ActiveSIDPlan.ActiveWaypoints.Last)
            End If
        Else
            msb.AppendLine(mHStr("1A000800") & Me.DepartureAirport.IFRDepartureRunway.Name)
        End If

        'Check if ICAO starts with a specific 1-letter region code
        Dim CleanArrICAO As String
        ' Same prefix rule as for the departure code. CleanArrICAO is used in the arrival line and
        ' in the final point line.
        If modP2ADataGlobal.StringContainsOneOf(Me.DestinationAirportICAOCode,
            New String() {mHStr("46BE1500"), mHStr("46DA1500"),
                          mHStr("46EA1500"), mHStr("46EB1500"),
                          mHStr("46EC1500"), mHStr("46ED1500"),
                          mHStr("46EE1500"), mHStr("46EF1500"),
                          mHStr("46FA1500"), mHStr("46F01500")}.ToList) Then
            If Me.DestinationAirportICAOCode.StartsWith(mHStr("7B120000")) Then
                CleanArrICAO = Me.DestinationAirportICAOCode.Remove(0, 1)
            Else
                CleanArrICAO = Me.DestinationAirportICAOCode
            End If
        Else
            CleanArrICAO = Me.DestinationAirportICAOCode
        End If
        msb.AppendLine(mHStr("1A001100") & CleanArrICAO)

        ' The approach's runway wins over any runway the airport already had, and it is stored
        ' back on DestinationAirport, so exporting changes airport state.
        If Me.ActiveApproachPlan IsNot Nothing AndAlso modP2ADataGlobal.gExportSIDSTARAppr Then
            msb.AppendLine(mHStr("1A000B00") & Me.ActiveApproachPlan.RunwayName)
            Me.DestinationAirport.IFRArrivalRunway =
                Me.ActiveApproachPlan.Runway
        Else
            ' Without an exported approach, the airport is asked to choose arrival operations only
            ' if no runway is set yet. If it still has none, the runway line is omitted.
            If Me.DestinationAirport.IFRArrivalRunway Is Nothing Then
                Me.DestinationAirport.SetUpIFRArrivalOperations(Me, Nothing, False)
            End If
            If Me.DestinationAirport.IFRArrivalRunway IsNot Nothing Then
                msb.AppendLine(mHStr("1A000B00") & Me.DestinationAirport.IFRArrivalRunway.Name)
            End If
        End If

        If Me.ActiveSTARPlan IsNot Nothing AndAlso modP2ADataGlobal.gExportSIDSTARAppr Then
            msb.AppendLine(mHStr("1A000E00") & Me.ActiveSTARPlan.Name)
            If Not String.IsNullOrEmpty(Me.ActiveSTARPlan.EnrouteTransitionName) Then
                If Me.ActiveSTARPlan.EnrouteTransitionSTAR IsNot Nothing Then 'het moet natuurlijk een STAR zijn
                    msb.AppendLine(mHStr("1A000D00") & Me.ActiveSTARPlan.EnrouteTransitionName)
                End If
            End If
            ' Appends the STAR's first waypoint unless the route already ends with the same
            ' identifier, mirroring the SID join at the front.
            If WptList.Count = 0 OrElse
                WptList.Last.Identifier <> Me.ActiveSTARPlan.ActiveWaypoints.First.Identifier Then
                WptList.Add(Me.ActiveSTARPlan.ActiveWaypoints.First)
            End If
        End If

        If Me.ActiveApproachPlan IsNot Nothing AndAlso modP2ADataGlobal.gExportSIDSTARAppr Then
            msb.AppendLine(mHStr("1A000F00") & Me.ActiveApproachPlan.Name)
            If Not String.IsNullOrEmpty(Me.ActiveApproachPlan.ApproachTransitionName) Then
                msb.AppendLine(mHStr("1A000A00") & Me.ActiveApproachPlan.ApproachTransitionName)
            End If
            ' When a STAR was exported, the STAR block has already made the list non-empty, so
            ' this condition is false and the approach's first waypoint is not added. Without a
            ' STAR, the waypoint is appended unless the route already ends with that identifier.
            If WptList.Count = 0 OrElse
                (ActiveSTARPlan Is Nothing AndAlso
                WptList.Last.Identifier <> Me.ActiveApproachPlan.ActiveWaypoints.First.Identifier) Then
                WptList.Add(Me.ActiveApproachPlan.ActiveWaypoints.First)
            End If
        End If

        ' Entries the loop below does not write are dropped first, so the count matches the lines.
        WptList.RemoveAll(Function(P) P.Type = FPWaypointType.TOD OrElse
                              (P.Type = FPWaypointType.TERP_Leg AndAlso
                               FlightData.GetNearestNavFix(P.Identifier, P.Position) Is Nothing))

        ' The two extra points are the departure and destination airport lines written around the
        ' loop. For example, 5 remaining waypoints give a count of 7.
        msb.AppendLine(mHStr("2B001300") & CStr(WptList.Count + 2))

        ' The departure point line carries the cleaned code, elevation in feet, latitude and
        ' longitude. It has no via or altitude field, unlike the route lines.
        msb.AppendLine(mHStr("1A001300") & CleanDepICAO & mHStr("160010") _
                       & CStr(Me.DepartureAirport.ElevationFt) _
                       & mHStr("1F0010") & Me.DepartureAirport.Position.Latitude _
                       & mHStr("1F0010") & Me.DepartureAirport.Position.Longitude)

        For Each W As FPWpt In WptList
            'On fait comme si VIA UNKWOWN était DIRECT en vue de l'export vers X-Plane 11 !
            Dim VIA As String = mHStr("1A0060XX")
            ' W.Via is upper-cased before comparing, so Via must not be Nothing. Any other value
            ' is written as given.
            If W.Via.ToUpper <> mHStr("41005500") Then
                VIA = W.Via
            End If

            ' The waypoint type only chooses the leading tag. Every route line has the same field
            ' order: identifier, via, TargetAltitude, latitude, longitude.
            Select Case W.Type
                Case FPWaypointType.Airport
                    msb.AppendLine(mHStr("1A001300") & W.Identifier & mHStr("1F0010") & VIA & mHStr("1F0010") _
                                   & CStr(W.TargetAltitude) _
                                   & mHStr("1F0010") & W.Position.Latitude _
                                   & mHStr("1F0010") & W.Position.Longitude)
                Case FPWaypointType.NDB
                    msb.AppendLine(mHStr("1A001F00") & W.Identifier & mHStr("1F0010") & VIA & mHStr("1F0010") _
                                   & CStr(W.TargetAltitude) _
                                   & mHStr("1F0010") & W.Position.Latitude _
                                   & mHStr("1F0010") & W.Position.Longitude)

                Case FPWaypointType.VOR
                    msb.AppendLine(mHStr("1A001900") & W.Identifier & mHStr("1F0010") & VIA & mHStr("1F0010") _
                                   & CStr(W.TargetAltitude) _
                                   & mHStr("1F0010") & W.Position.Latitude _
                                   & mHStr("1F0010") & W.Position.Longitude)

                Case FPWaypointType.Unknown, FPWaypointType.UserDefined
                    ' These types are written under the identifier that GetProperCarbonIdent
                    ' returns, not under W.Identifier.
                    Dim CleanStr As String = GetProperCarbonIdent(W)

                    msb.AppendLine(mHStr("1A002500") & CleanStr & mHStr("1F0010") & VIA & mHStr("1F0010") _
                                   & CStr(W.TargetAltitude) _
                                   & mHStr("1F0010") & W.Position.Latitude _
                                   & mHStr("1F0010") & W.Position.Longitude)

                Case FPWaypointType.Waypoint, FPWaypointType.Terminal_Waypoint, FPWaypointType.Named
                    Dim CleanStr As String
                    ' A named waypoint keeps its own identifier only if a nav fix with that
                    ' identifier is found near its position. Otherwise it is written like a
                    ' user-defined point.
                    If FlightData.GetNearestNavFix(W.Identifier,
                                                W.Position) IsNot Nothing Then
                        msb.AppendLine(mHStr("1A000900") & W.Identifier & mHStr("1F0010") & VIA & mHStr("1F0010") _
                                   & CStr(W.TargetAltitude) _
                                   & mHStr("1F0010") & W.Position.Latitude _
                                   & mHStr("1F0010") & W.Position.Longitude)
                    Else
                        CleanStr = GetProperCarbonIdent(W)
                        msb.AppendLine(mHStr("1A002500") & CleanStr & mHStr("1F0010") & VIA & mHStr("1F0010") _
                                   & CStr(W.TargetAltitude) _
                                   & mHStr("1F0010") & W.Position.Latitude _
                                   & mHStr("1F0010") & W.Position.Longitude)
                    End If
                Case FPWaypointType.Runway
                    msb.AppendLine(mHStr("1A001300") & W.Identifier & mHStr("1F0010") & VIA & mHStr("1F0010") _
                                   & CStr(W.TargetAltitude) _
                                   & mHStr("1F0010") & W.Position.Latitude _
                                   & mHStr("1F0010") & W.Position.Longitude)
                Case FPWaypointType.TERP_Leg
                    ' The fix found near this point picks the tag by its NavFixType, and any other
                    ' fix type falls back to the waypoint tag. Legs with no fix were removed
                    ' before counting, so the Nothing case writes no line and the count stays
                    ' correct.
                    Dim W1 As NavFix = FlightData.GetNearestNavFix(W.Identifier, W.Position)
                    If W1 IsNot Nothing Then
                        If W1.Type = NavFixType.Airport Then
                            msb.AppendLine(mHStr("1A001300") & W.Identifier & mHStr("1F0010") & VIA & mHStr("1F0010") _
                                           & CStr(W.TargetAltitude) _
                                           & mHStr("1F0010") & W.Position.Latitude _
                                           & mHStr("1F0010") & W.Position.Longitude)
                        ElseIf W1.Type = NavFixType.NDB Then
                            msb.AppendLine(mHStr("1A001F00") & W.Identifier & mHStr("1F0010") & VIA & mHStr("1F0010") _
                                           & CStr(W.TargetAltitude) _
                                           & mHStr("1F0010") & W.Position.Latitude _
                                           & mHStr("1F0010") & W.Position.Longitude)
                        ElseIf W1.Type = NavFixType.VOR Then
                            msb.AppendLine(mHStr("1A001900") & W.Identifier & mHStr("1F0010") & VIA & mHStr("1F0010") _
                                           & CStr(W.TargetAltitude) _
                                           & mHStr("1F0010") & W.Position.Latitude _
                                           & mHStr("1F0010") & W.Position.Longitude)
                        Else
                            msb.AppendLine(mHStr("1A000900") & W.Identifier & mHStr("1F0010") & VIA & mHStr("1F0010") _
                                           & CStr(W.TargetAltitude) _
                                           & mHStr("1F0010") & W.Position.Latitude _
                                           & mHStr("1F0010") & W.Position.Longitude)
                        End If
                    End If
                Case Else
                    ' TOD points were already removed from the list. Any remaining type is written
                    ' like a user-defined point.
                    If W.Type <> FPWaypointType.TOD Then
                        Dim CleanStr As String = GetProperCarbonIdent(W)
                        msb.AppendLine(mHStr("1A002500") & CleanStr & mHStr("1F0010") & VIA & mHStr("1F0010") _
                                   & CStr(W.TargetAltitude) _
                                   & mHStr("1F0010") & W.Position.Latitude _
                                   & mHStr("1F0010") & W.Position.Longitude)
                    End If
            End Select
        Next

        ' The arrival line uses its own separator string after the code, different from the one in
        ' the departure line.
        msb.AppendLine(mHStr("1A001300") & CleanArrICAO & mHStr("16001100") _
                       & CStr(Me.DestinationAirport.ElevationFt) _
                       & mHStr("1F0010") & Me.DestinationAirport.Position.Latitude _
                       & mHStr("1F0010") & Me.DestinationAirport.Position.Longitude)

        ' The whole text is built in memory first, so an exception earlier in the method leaves
        ' any existing file at FilePath untouched. This constructor creates the file or overwrites
        ' it.
        Using w1 As IO.StreamWriter = New IO.StreamWriter(FilePath)
            w1.Write(msb.ToString)
            w1.Close()
        End Using
        ' Only the file name, not the full path, is shown in the message.
        PublishPhrase(mHStr("2C101800") & IO.Path.GetFileName(FilePath) & mHStr("07003300"), System.Drawing.Color.Aqua)

    End Sub

End Class
