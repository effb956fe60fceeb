' Two importers turn a plain-text flight plan, one entry per line, into this plan's departure and
' destination airports and its en-route waypoints in ActiveRouteWpts, then call
' BuildFPRoute(False). Both split the text on line feeds and take the first entry as the departure
' and the last as the destination. They walk the entries between those two, resolving each name to
' the nav fix nearest the previous route point or parsing it as a radial or coordinate entry.
' Airway and procedure names are held in a running CurrentVia and attached to the next waypoint
' that resolves. ImportFromSimBrief also reads runway, approach and transition suffixes after a
' slash, and sets up the SID before the STAR. Any exception is traced and makes the importer
' return False.
Imports System.Xml.Serialization

Imports System.Data.SqlClient
Imports P2ATrafficControl
Imports GMap.NET.WindowsForms

Imports System.Math

Partial Public Class FltPlan

    ''' <summary>
    ''' Returns True once the route is rebuilt, and False when any exception escapes. For example,
    ''' text with fewer than two entries makes FltPlanWptsStrList(1) throw. ActiveRouteWpts is not
    ''' cleared here, so a waypoint already in it becomes the search origin for the first new one.
    ''' </summary>
    Public Function ImportFlightPlanDatabaseFltPlan(Text As String) As Boolean
        Try
            ' CRLF pairs become LF, so entries may be separated by CRLF or bare LF characters.
            ' Text on either side of a CRLF becomes separate entries.
            Text = Text.Replace("" & Chr(13) & Chr(10) & "", Chr(10))

            Dim SR As New IO.StringReader(Text)
            Dim wHold As String
            wHold = SR.ReadToEnd()
            ' RemoveEmptyEntries drops blank lines, so index 0 is always the first non-empty entry
            ' and Last is the final one.
            Dim FltPlanWptsStrList As List(Of String) = wHold.Split(New String() {vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList
            'first line contains the dep and arr airports
            wHold = SR.ReadLine
            ' SR has already been read to the end by ReadToEnd, so ReadLine returns Nothing and
            ' the Else branch is the one that runs.
            If wHold IsNot Nothing AndAlso Not String.IsNullOrEmpty(wHold.Trim) Then
                'do nothing
            Else
                ' Both airports are looked up before any waypoint is resolved, because the
                ' departure position is the search origin while the route is still empty.
                DepartureAirportICAOCode = FltPlanWptsStrList(0).Trim.ToUpper
                DepartureAirport = FlightData.GetAirport(DepartureAirportICAOCode, True, True)
                DestinationAirportICAOCode = FltPlanWptsStrList.Last.Trim.ToUpper
                DestinationAirport = FlightData.GetAirport(DestinationAirportICAOCode, True, True)

                'make sure  is not a runway of a SID
                If FlightData.GetSID(FltPlanWptsStrList(1).Trim.ToUpper, DepartureAirport) IsNot Nothing Then
                    'skip it
                    FltPlanWptsStrList.RemoveAt(1)
                End If
                'make sure  is not a runway of a STAR
                If FlightData.GetSTAR(FltPlanWptsStrList(FltPlanWptsStrList.Count - 2).Trim.ToUpper, DestinationAirport) IsNot Nothing Then
                    'skip it
                    If FlightData.GetNearestNavFix(FltPlanWptsStrList(FltPlanWptsStrList.Count - 2).Trim.ToUpper, DestinationAirport.Position) Is Nothing Then
                        ' A STAR name in the second-to-last entry is removed only when no nav fix
                        ' of that name exists near the destination, so a fix sharing the name
                        ' stays as a route point.
                        FltPlanWptsStrList.RemoveAt(FltPlanWptsStrList.Count - 2)
                    End If
                End If
                'create the wpts
                Dim CurrentWpt As FPWpt
                Dim CurrentVia As String

                CurrentVia = Nothing
                ' Indexes 1 through Count-2 exclude the departure and destination entries. With
                ' exactly two entries the loop runs zero times.
                For I As Integer = 1 To FltPlanWptsStrList.Count - 2
                    CurrentWpt = Nothing
                    ' One-character entries are skipped here but still count later: the entry
                    ' after one is accepted as a waypoint at any distance.
                    If FltPlanWptsStrList(I).Length > 1 Then
                        If FltPlanWptsStrList(I).Contains("/") Then
                            ' Everything from the first slash on is dropped, so "ABCDE/XYZ" is
                            ' looked up as "ABCDE".
                            FltPlanWptsStrList(I) = FltPlanWptsStrList(I).Substring(0, FltPlanWptsStrList(I).IndexOf("/"))
                        End If
                        Dim CurrentWptPos As GeoPoint

                        ' Names are resolved near the last route waypoint, so after a SID the next
                        ' name is matched near the end of the SID. With an empty route the
                        ' departure airport is the origin.
                        If ActiveRouteWpts.Count > 0 Then
                            CurrentWptPos = ActiveRouteWpts.Last.Position 'because of SIDS we cannot use create the route, with their strung wpts, when there is no route waypoint we are to start from the last sid wpt. ent new item to the end of the sid
                        Else
                            CurrentWptPos = DepartureAirport.Position
                        End If
                        'try to find a treu sid wpt
                        Dim wNavFix As NavFix = FlightData.GetNearestNavFix(FltPlanWptsStrList(I).Trim.ToUpper, CurrentWptPos)
                        If wNavFix IsNot Nothing Then
                            ' The value CurrentWptPos returns for the fix position is compared
                            ' against 500, 2000 and 3000. The fix is accepted if it is under 500,
                            ' if the previous entry has length 1, or if it is under 2000 with a
                            ' via pending. It is also accepted if it is under 3000 with a via, two
                            ' or more route waypoints and a turn under 90 degrees from the last
                            ' leg. Because AndAlso binds tighter than OrElse, a via of SID, STAR,
                            ' APR or TRANS accepts it at any distance. A far fix that is not an
                            ' airway name is ignored.
                            If CurrentWptPos(wNavFix.Position) < 500 _
                                    OrElse FltPlanWptsStrList(I - 1).Length = 1 _
                                    OrElse CurrentWptPos(wNavFix.Position) < 2000 AndAlso Not String.IsNullOrEmpty(CurrentVia) _
                                    OrElse (CurrentWptPos(wNavFix.Position) < 3000 AndAlso Not CurrentVia Is Nothing AndAlso ActiveRouteWpts.Count > 1 AndAlso Abs(Geo.GetTurnToCourseDegrees(Geo.GetTrueCourseDegrees(ActiveRouteWpts(ActiveRouteWpts.Count - 2).Position, ActiveRouteWpts.Last.Position), Geo.GetTrueCourseDegrees(ActiveRouteWpts.Last.Position, wNavFix.Position))) < 90 OrElse {"SID", "STAR", "APR", "TRANS"}.Contains(CurrentVia)) Then
                                '-dont bother with this wpts when NOT via is programmed or if the wpt is to close to the previous one (possibely the last sid wpt)
                                '   -else if in a sid do a normal addnavwpt
                                CurrentWpt = New FPWpt(wNavFix)
                            ElseIf FlightData.GetAirway(FltPlanWptsStrList(I).Trim.ToUpper) IsNot Nothing Then
                                'if it is an airway keep it for the next wpt
                                CurrentVia = FltPlanWptsStrList(I).Trim.ToUpper
                            End If
                        Else 'this section is for coordinates and radio nav fixes on a radial
                            ' When no nav fix has this name, the entry is tested in turn. Seven or
                            ' more characters starting with a digit go to GetRadialFPWpt. Five
                            ' characters that are numeric once N, S, E and W are removed go to
                            ' GetGeoPointFromSimSTR. Any other name except TOP and T/D becomes the
                            ' pending via.
                            If FltPlanWptsStrList(I).Length >= 7 AndAlso IsNumeric(FltPlanWptsStrList(I).Substring(0, 1)) Then
                                'it should be a radio aid and radial, ex 64151.62W013264 is lat/long
                                CurrentWpt = GetRadialFPWpt(FltPlanWptsStrList(I).Trim.ToUpper)
                            ElseIf FltPlanWptsStrList(I).Length = 5 AndAlso IsNumeric(FltPlanWptsStrList(I).Replace("N", "").Replace("S", "").Replace("E", "").Replace("W", "")) Then
                                Dim wP As String = FltPlanWptsStrList(I)
                                Dim GeoPoint = GetGeoPointFromSimSTR(wP)
                                ' A coordinate entry that GetGeoPointFromSimSTR cannot turn into a
                                ' point yields no waypoint, and any pending via stays for the next
                                ' one.
                                If GeoPoint Is Nothing Then
                                    'this the case for a pbd wpt, data invalid to find the wpt
                                Else
                                    CurrentWpt = GetLatLonFPWpt(GeoPoint.Latitude, GeoPoint.Longitude)
                                    ' A coordinate waypoint whose generated identifier matches no
                                    ' known nav fix gets a trailing "?" to mark it.
                                    If FlightData.GetNavFix(CurrentWpt.Identifier, "") Is Nothing Then CurrentWpt.Identifier &= "?"
                                End If
                            ElseIf FltPlanWptsStrList(I).Trim.ToUpper <> "TOP" AndAlso FltPlanWptsStrList(I).Trim.ToUpper <> "T/D" Then
                                ' The name is held as the via even when no airway by that name is
                                ' known. A later via entry replaces it before it is used.
                                CurrentVia = FltPlanWptsStrList(I).Trim.ToUpper
                            End If

                        End If
                        If Not CurrentWpt Is Nothing Then
                            If Not CurrentVia Is Nothing Then
                                CurrentWpt.Via = CurrentVia
                                ' DCT is stored as "VIA" and skips the airway lookup. Any other
                                ' via is looked up as an airway running from the previous route
                                ' waypoint to this one.
                                If CurrentWpt.Via = "DCT" Then
                                    CurrentWpt.Via = "VIA"
                                Else
                                    If ActiveRouteWpts.Count > 0 Then
                                        Dim wCurrentWpt As FPWpt = ActiveRouteWpts.Last
                                        If wCurrentWpt IsNot Nothing Then
                                            Try
                                                Dim wAW As Airway = FlightData.GetAirway(CurrentWpt.Via, wCurrentWpt.Identifier, CurrentWpt.Identifier)
                                                ' AddAirway receives the fixes at both ends. A
                                                ' failed lookup is only traced, and the waypoint is
                                                ' still added below.
                                                If wAW IsNot Nothing Then AddAirway(wCurrentWpt.Fix, CurrentWpt.Fix, wAW)
                                            Catch ex As Exception
                                                Trace.WriteLine("")
                                                Trace.WriteLine(ex.ToString)
                                            End Try
                                        End If

                                    End If

                                End If
                                ' One waypoint consumes the via, so the next waypoint starts
                                ' without one unless a new via entry appears.
                                CurrentVia = Nothing
                            End If
                            ' A waypoint whose identifier equals the last route waypoint's is
                            ' dropped, so a repeated name gives one waypoint; the same name
                            ' further back is still added.
                            If ActiveRouteWpts.Count = 0 OrElse (ActiveRouteWpts.Count > 0 AndAlso CurrentWpt.Identifier <> ActiveRouteWpts.Last.Identifier) Then

                                ActiveRouteWpts.Add(CurrentWpt)
                            End If
                        End If
                    End If
                Next
                ' The destination is added to Route, not to ActiveRouteWpts, after all en-route
                ' waypoints are in place.
                CurrentWpt = New FPWpt(DestinationAirport)

                Route.Add(CurrentWpt)

            End If
            Dim wAWCount As Integer = ActiveRouteWpts.Count
            Dim wFltPlanFPWptList As New List(Of FPWpt)
            wFltPlanFPWptList.AddRange(ActiveRouteWpts)
            ' BuildFPRoute(False) runs only after the waypoints, the airways and the destination
            ' have been set.
            Me.BuildFPRoute(False)
            ImportFlightPlanDatabaseFltPlan = True
        Catch ex As Exception
            Trace.WriteLine("")
            Trace.WriteLine(ex.ToString)
            ImportFlightPlanDatabaseFltPlan = False
        End Try
        Return ImportFlightPlanDatabaseFltPlan
    End Function
    ''' <summary>
    ''' Uses the same route walk as ImportFlightPlanDatabaseFltPlan, with checks that show a message
    ''' and return False. These cover empty text, no entries, and an unknown departure or
    ''' destination airport. Before the walk it sets the departure runway and SID from the first
    ''' entries, and the arrival runway, approach and STAR from the last ones.
    ''' </summary>
    Public Function ImportFromSimBrief(Text As String) As Boolean
        Try
            ' A single Replace pass collapses doubled line feeds. Any blank entries left over are
            ' removed by the split.
            Text = Text.Replace("" & Chr(13) & Chr(10) & "", Chr(10)).Replace("" & Chr(10) & Chr(10) & "", Chr(10))

            Dim SR As New IO.StringReader(Text)
            Dim wHold As String
            wHold = SR.ReadToEnd()
            If String.IsNullOrEmpty(wHold) Then
                MessageBox.Show(Me, "No data to import")
                Return False
            End If
            Dim FltPlanWptsStrList As List(Of String) = wHold.Split(New String() {vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList
            'first line contains the dep and arr airports
            wHold = SR.ReadLine
            Dim index As Integer = 0
            ' ReadLine after ReadToEnd returns Nothing, so this test reduces to having at least
            ' one entry. Text made only of line feeds reaches the Else message.
            If FltPlanWptsStrList.Count > 0 AndAlso (wHold Is Nothing OrElse String.IsNullOrEmpty(wHold.Trim)) Then
                If FltPlanWptsStrList(index).Contains("/") Then
                    ' A four-character code before the slash is expected. For example, "EGLL/27R"
                    ' gives "EGLL" and runway "27R". A shorter entry makes Substring throw
                    ' outside the inner Try, so the import returns False.
                    DepartureAirportICAOCode = FltPlanWptsStrList(index).Substring(0, 4).ToUpper()
                    DepartureAirport = FlightData.GetAirport(DepartureAirportICAOCode, False, True)
                    If DepartureAirport IsNot Nothing Then
                        Try
                            ' Substring(5) is whatever follows the slash of the four-character
                            ' code. If GetRunway throws, the exception is traced and
                            ' ActiveDepartureRunway keeps its previous value.
                            DepartureAirport.ActiveDepartureRunway = DepartureAirport.GetRunway(FltPlanWptsStrList(0).Substring(5))
                        Catch ex As Exception
                            Trace.WriteLine("")
                            Trace.WriteLine(ex.ToString)
                        End Try
                    End If
                Else
                    DepartureAirportICAOCode = FltPlanWptsStrList(index).Trim.ToUpper()
                    DepartureAirport = FlightData.GetAirport(DepartureAirportICAOCode, False, True)
                    If DepartureAirport IsNot Nothing Then
                        Try
                            ' Without a slash, the runway comes from GetIFRDepartureRunway.
                            DepartureAirport.ActiveDepartureRunway = DepartureAirport.GetIFRDepartureRunway
                        Catch ex As Exception
                            Trace.WriteLine("")
                            Trace.WriteLine(ex.ToString)
                        End Try
                    End If
                End If
                If DepartureAirport Is Nothing Then
                    MessageBox.Show(Me, "Couldn't retrieve the DepartureAirport from this flightplan")
                    Trace.WriteLine("@@add activedeprwy to arr apt entry")
                    Return False
                Else
                    If Not DepartureAirport.ActiveDepartureRunway Is Nothing Then
                        DepartureAirport.IFRDepartureRunway = DepartureAirport.ActiveDepartureRunway
                        ' The SID name is expected right after the departure entry. An entry
                        ' longer than six characters at index 1 is passed over, so the name is
                        ' read from index 2. For example, "EGLL/27R", "ABCDEFG", "SIDX", "FIXA"
                        ' tests "SIDX" and then "FIXA".
                        index += 1
                        If FltPlanWptsStrList(index).Trim.Length > 6 Then index += 1
                        Dim wSIDName As String = FltPlanWptsStrList(index).Trim.ToUpper
                        If wSIDName.ToUpper <> "VIA" AndAlso wSIDName.ToUpper <> "DCT" Then
                            If FlightData.GetSID(wSIDName, DepartureAirport) IsNot Nothing Then
                                'this is a sid
                                index += 1 'get next wpt
                                ' The entry after the SID name must resolve to a nav fix near the
                                ' departure airport before a SIDPlan is built. That entry, the SID
                                ' name and the runway name go to InitSID. These entries stay in
                                ' the list, so the route loop walks them too.
                                If FlightData.GetNearestNavFix(FltPlanWptsStrList(index).Trim.ToUpper, DepartureAirport.Position) IsNot Nothing Then
                                    'make sure this is not an ident name in the runway
                                    ActiveSIDPlan = New SIDPlan
                                    ActiveSIDPlan.InitSID(DepartureAirport, wSIDName, FltPlanWptsStrList(index), DepartureAirport.IFRDepartureRunway.Name)
                                End If
                            End If
                        End If
                    End If
                End If
                'note : always do the sid before the star 
                Dim wS As String = FltPlanWptsStrList.Last
                If wS.Contains("/") Then
                    ' The last entry holds the destination as a four-character code before a
                    ' slash, followed by a runway or an approach. Unlike the departure, this code
                    ' is not upper-cased.
                    DestinationAirportICAOCode = wS.Substring(0, 4)
                    DestinationAirport = FlightData.GetAirport(DestinationAirportICAOCode, True, True)

                    If DestinationAirport IsNot Nothing Then
                        Try
                            Dim SimbArrival As String = wS.Substring(5)
                            ' A leading digit means a runway. For example, "EGLL/27L" gives
                            ' "27L".
                            If IsNumeric(SimbArrival.First) Then
                                'we have a runway change, plan modified
                                Dim wRW As Runway = DestinationAirport.GetRunway(SimbArrival)
                                ' A leading digit means the suffix is passed to GetRunway as a
                                ' runway name, and the result is made the IFR arrival runway.
                                DestinationAirport.SetIFRArrivalRunway(wRW, True)
                            Else
                                Dim wTransition As String
                                Dim wAppName As String
                                ' Text before the first dot is the transition and the rest is the
                                ' approach name. "ALPHA.ILS27" gives transition "ALPHA" and
                                ' approach "ILS27"; "ILS27" alone gives an empty transition.
                                If SimbArrival.Contains(".") Then
                                    wTransition = SimbArrival.Substring(0, SimbArrival.IndexOf("."))
                                    wAppName = SimbArrival.Substring(SimbArrival.IndexOf(".") + 1, SimbArrival.Length - SimbArrival.IndexOf(".") - 1)
                                Else
                                    wAppName = SimbArrival
                                    wTransition = ""
                                End If
                                If Not String.IsNullOrEmpty(wAppName) Then
                                    Dim wA As FINALApproach = FlightData.GetApproach(wAppName, DestinationAirportICAOCode)
                                    ActiveApproachPlan = New ApproachPlan(wA)
                                    If Not String.IsNullOrEmpty(wTransition) Then ActiveApproachPlan.SetTransition(wTransition)
                                End If
                                ' The arrival runway follows the runway of whatever
                                ' ActiveApproachPlan exists, including one set before this import
                                ' when the approach name was empty.
                                If ActiveApproachPlan IsNot Nothing Then
                                    DestinationAirport.SetIFRArrivalRunway(ActiveApproachPlan.Runway, True)
                                End If
                            End If
                        Catch ex As Exception
                            Trace.WriteLine("")
                            Trace.WriteLine(ex.ToString)
                        End Try
                    End If
                Else
                    DestinationAirportICAOCode = wS.Trim.ToUpper
                    DestinationAirport = FlightData.GetAirport(DestinationAirportICAOCode, True, True)
                    If DestinationAirport IsNot Nothing Then
                        Try
                            ' A bare destination code is looked up after Trim and ToUpper.
                            ' SetIFRArrivalRunway is then called with Nothing, and the STAR block
                            ' below runs only if IFRArrivalRunway ends up set.
                            DestinationAirport.SetIFRArrivalRunway(Nothing, False)
                        Catch ex As Exception
                            Trace.WriteLine("")
                            Trace.WriteLine(ex.ToString)
                        End Try
                    End If
                End If
                If DestinationAirport Is Nothing Then
                    MessageBox.Show(Me, "Couldn't retrieve the arrival airport.This flightplan will not work")
                    Trace.WriteLine("@@add activearrrwuy to arr apt entry")
                    Return False
                End If

                'make sure this is not a runway of a star
                If Not DestinationAirport.IFRArrivalRunway Is Nothing Then
                    ' With an arrival runway known, the second-to-last entry is tested as a STAR
                    ' name and the third-to-last as its transition, unless that entry is VIA or
                    ' DCT. For example, "TRANSX", "STARY", "DEST/27L" builds a STARPlan from STARY
                    ' and TRANSX.
                    Dim wS2 As String = FltPlanWptsStrList(FltPlanWptsStrList.Count - 2).Trim.ToUpper
                    Dim wS1 As String = FltPlanWptsStrList(FltPlanWptsStrList.Count - 3).Trim.ToUpper
                    If wS1.ToUpper <> "VIA" AndAlso wS1.ToUpper <> "DCT" Then
                        If DestinationAirport IsNot Nothing Then
                            If FlightData.GetSTAR(wS2, DestinationAirport) IsNot Nothing Then
                                ' Removing the STAR name keeps it out of the route loop. The
                                ' transition entry stays and is walked as a route point.
                                FltPlanWptsStrList.RemoveAt(FltPlanWptsStrList.Count - 2)
                                'note : always do the star afetr the sid
                                ActiveSTARPlan = New STARPlan(DestinationAirport, DestinationAirport.IFRArrivalRunway.Name, wS2, wS1)
                            ElseIf wS2.Length > 5 Then
                                ' The message is shown for an unresolved name longer than five
                                ' characters. Execution then continues into the route loop.
                                MessageBox.Show(Me, "Last Wpts On Importation Doesn't Already Exist In This Program Database, Import Halted." & vbCrLf & vbCrLf & "If You Need to Have This Wpts For FlightPlanning, Use The Database Updating Tool To Insert The Waypoint In The Database Or Manually Add The Waypoint To The Ifly* File Using The Same Name For This Wpt As Above And Restart P2A", "Error On Wpts Importation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                            End If
                        End If
                    End If
                End If

                Dim CurrentVia As String
                CurrentVia = Nothing
                'Parse the route imported
                For I As Integer = 1 To FltPlanWptsStrList.Count - 2
                    ' The loop matches the one in ImportFlightPlanDatabaseFltPlan. It always
                    ' starts at index 1, whatever index the SID scan reached.
                    Dim Wpt As FPWpt = Nothing
                    If FltPlanWptsStrList(I).Length > 1 Then
                        If FltPlanWptsStrList(I).Contains("/") Then
                            FltPlanWptsStrList(I) = FltPlanWptsStrList(I).Substring(0, FltPlanWptsStrList(I).IndexOf("/"))
                        End If
                        Dim CurrentWptPos As GeoPoint
                        If ActiveRouteWpts.Count > 0 Then
                            CurrentWptPos = ActiveRouteWpts.Last.Position 'because of SIDS we cannot use create the route, with their strung wpts, when there is no route waypoint we are to start from the last sid wpt. ent new item to the end of the sid
                        ElseIf DepartureAirport IsNot Nothing Then
                            ' DepartureAirport is set at this point, because a missing departure
                            ' returned above.
                            CurrentWptPos = DepartureAirport.Position
                        End If
                        'try to find a treu sid wpt
                        Dim wNavFix As NavFix = FlightData.GetNearestNavFix(FltPlanWptsStrList(I).Trim.ToUpper, CurrentWptPos)
                        If wNavFix IsNot Nothing Then
                            ' Same acceptance test as the other importer: under 500, after a
                            ' one-character entry, under 2000 with a via, or under 3000 with a via
                            ' and a turn under 90 degrees. A via of SID, STAR, APR or TRANS
                            ' accepts the fix at any distance.
                            If CurrentWptPos(wNavFix.Position) < 500 _
                                    OrElse FltPlanWptsStrList(I - 1).Length = 1 _
                                    OrElse CurrentWptPos(wNavFix.Position) < 2000 AndAlso Not String.IsNullOrEmpty(CurrentVia) _
                                    OrElse (CurrentWptPos(wNavFix.Position) < 3000 AndAlso Not CurrentVia Is Nothing AndAlso ActiveRouteWpts.Count > 1 AndAlso Abs(Geo.GetTurnToCourseDegrees(Geo.GetTrueCourseDegrees(ActiveRouteWpts(ActiveRouteWpts.Count - 2).Position, ActiveRouteWpts.Last.Position), Geo.GetTrueCourseDegrees(ActiveRouteWpts.Last.Position, wNavFix.Position))) < 90 OrElse {"SID", "STAR", "APR", "TRANS"}.Contains(CurrentVia)) Then
                                '-dont bother with this wpts when NOT via is programmed or if the wpt is to close to the previous one (possibely the last sid wpt)
                                '   -else if in a sid do a normal addnavwpt
                                Wpt = New FPWpt(wNavFix)
                            ElseIf FlightData.GetAirway(FltPlanWptsStrList(I).Trim.ToUpper) IsNot Nothing Then
                                'if it is an airway keep it for the next wpt
                                CurrentVia = FltPlanWptsStrList(I).Trim.ToUpper
                            End If
                        Else 'this section is for coordinates and radio nav fixes on a radial
                            If FltPlanWptsStrList(I).Length >= 7 AndAlso IsNumeric(FltPlanWptsStrList(I).Substring(0, 1)) Then
                                'it should be a radio aid and radial, ex 64151.62W013264 is lat/long
                                Wpt = GetRadialFPWpt(FltPlanWptsStrList(I).Trim.ToUpper)
                            ElseIf FltPlanWptsStrList(I).Length = 5 AndAlso IsNumeric(FltPlanWptsStrList(I).Replace("N", "").Replace("S", "").Replace("E", "").Replace("W", "")) Then
                                Dim wP As String = FltPlanWptsStrList(I)
                                Dim GeoPoint = GetGeoPointFromSimSTR(wP)
                                If GeoPoint Is Nothing Then
                                    'this the case for a pbd wpt, data invalid to find the wpt
                                Else
                                    Wpt = GetLatLonFPWpt(GeoPoint.Latitude, GeoPoint.Longitude)
                                    ' Unknown coordinate identifiers get the same trailing "?" as
                                    ' in the other importer.
                                    If FlightData.GetNavFix(Wpt.Identifier, "") Is Nothing Then Wpt.Identifier &= "?"
                                End If
                            ElseIf FltPlanWptsStrList(I).Trim.ToUpper <> "TOP" AndAlso FltPlanWptsStrList(I).Trim.ToUpper <> "T/D" Then
                                CurrentVia = FltPlanWptsStrList(I).Trim.ToUpper
                            End If

                        End If
                        If Not Wpt Is Nothing Then
                            If Not CurrentVia Is Nothing Then
                                Wpt.Via = CurrentVia
                                If Wpt.Via = "DCT" Then
                                    Wpt.Via = "VIA"
                                Else
                                    If ActiveRouteWpts.Count > 0 Then
                                        Dim wCurrentWpt As FPWpt = ActiveRouteWpts.Last
                                        If wCurrentWpt IsNot Nothing Then
                                            Try
                                                ' The airway is looked up by via name and by the
                                                ' identifiers at both ends. When it is found,
                                                ' AddAirway links the two fixes; a lookup failure is
                                                ' traced and the waypoint is kept.
                                                Dim wAW As Airway = FlightData.GetAirway(Wpt.Via, wCurrentWpt.Identifier, Wpt.Identifier)
                                                If wAW IsNot Nothing Then AddAirway(wCurrentWpt.Fix, Wpt.Fix, wAW)
                                            Catch ex As Exception
                                                Trace.WriteLine("")
                                                Trace.WriteLine(ex.ToString)
                                            End Try
                                        End If

                                    End If

                                End If
                                CurrentVia = Nothing
                            End If
                            ' Consecutive duplicate identifiers are dropped here as well.
                            If ActiveRouteWpts.Count = 0 OrElse (ActiveRouteWpts.Count > 0 AndAlso Wpt.Identifier <> ActiveRouteWpts.Last.Identifier) Then

                                ActiveRouteWpts.Add(Wpt)
                            End If
                        End If
                    End If
                Next
            Else
                MessageBox.Show(Me, "Flightplan without waypoints have been imported, import canceled")
                Return False
            End If

            Dim wAWCount As Integer = ActiveRouteWpts.Count
            Dim wFltPlanFPWptList As New List(Of FPWpt)
            wFltPlanFPWptList.AddRange(ActiveRouteWpts)
            ' Unlike the other importer, no destination FPWpt is appended to Route before
            ' BuildFPRoute(False).
            Me.BuildFPRoute(False)
            ImportFromSimBrief = True
        Catch ex As Exception
            Trace.WriteLine("")
            Trace.WriteLine(ex.ToString)
            ' Any exception ends the import with False. One example is an out-of-range index when
            ' fewer than three entries exist for the STAR check.
            Return False
        End Try
        Return ImportFromSimBrief
    End Function
End Class
