' Turns imported route text into this flight plan's airports, runway, SID, STAR, approach plans
' and route waypoints. ImportNavigraphFltPlan splits the text into tokens, resolves the first
' token as the departure airport (with an optional runway) and the last token as the destination
' (with an optional runway or approach code), then walks the middle tokens. Each middle token
' becomes a nav fix, an airway name held for the next leg, or a coordinate waypoint built by the
' GeoPoint helpers. Both airports must be resolved before the SID, STAR and reference-point
' lookups that depend on them, and BuildFPRoute runs last on the collected ActiveRouteWpts.
Imports System.IO

Partial Public Class FltPlan
    ''' <summary>
    ''' Splits a coordinate token at a marker: the latitude is the text before the marker and the
    ''' longitude is the text after it, minus its final character. Each part is negated according to
    ''' which marker is found, and the pair is formatted by GeoPointMaxDecimalsToSecString.
    ''' </summary>
    Private Function GeoPointToMidStringFormat(LatLon As String) As String
        Dim iLatSec As Integer
        Dim iLonSec As Integer
        ' An index below 2 (not found, or too early to follow a latitude) makes the code fall back
        ' to the second marker string.
        Dim SpaceLoc As Integer = LatLon.IndexOf(EncryptedStrings.Get(19377))

        If SpaceLoc < 2 Then
            SpaceLoc = LatLon.IndexOf(EncryptedStrings.Get(19380))
        End If
        If LatLon(SpaceLoc) = EncryptedStrings.Get(19377) Then
            iLatSec = CInt(LatLon.Substring(0, SpaceLoc))
        Else
            iLatSec = (CDbl(LatLon.Substring(0, SpaceLoc)) * -1)
        End If
        Dim tmpStr As String = LatLon.Substring(SpaceLoc + 1)
        ' Drops the trailing hemisphere character so that only longitude digits are left for Val.
        tmpStr = tmpStr.Substring(0, tmpStr.Length - 1)
        If LatLon.Last = EncryptedStrings.Get(19383) Then
            iLonSec = Val(tmpStr)
        Else
            iLonSec = (Val(tmpStr) * -1)
        End If
        Return GeoPointMaxDecimalsToSecString(iLatSec, iLonSec)
    End Function
    ''' <summary>
    ''' Builds an unnamed waypoint at the given position; its Identifier and Name are both the
    ''' formatted coordinate string, so two points at the same position share an identifier.
    ''' </summary>
    Friend Function AddNewWpt(Lat As Integer, Lon As Integer) As FPWpt
        Dim r As New FPWpt With {
            .Type = FPWaypointType.UnNamed,
            .Position = New GeoPoint(Lat, Lon)
        }
        Dim tmpID As String = GeoPointMaxDecimalsToSecString(Lat, Lon)
        r.Identifier = tmpID
        r.Name = tmpID
        Return r
    End Function
    ''' <summary>
    ''' Parses whole-degree coordinate tokens, with the latitude before the marker and the longitude
    ''' after it. Each value is negated by its marker, and the result is an existing nav fix at that
    ''' exact point if one exists, otherwise a new unnamed waypoint.
    ''' </summary>
    Private Function GeoPointToMaxDecimalsFormat(LatLon As String) As FPWpt
        Dim iLat As Integer
        Dim iLon As Integer
        Dim SpaceLoc As Integer = LatLon.IndexOf(EncryptedStrings.Get(19377))

        If SpaceLoc < 2 Then
            SpaceLoc = LatLon.IndexOf(EncryptedStrings.Get(19380))
        End If
        iLat = CInt(LatLon.Substring(0, SpaceLoc))

        If iLat = 0 Then
            iLat = 0
        ElseIf iLat = 90 Then
            iLat = 90
        End If
        ' Here the second marker means a negative latitude, and further down a trailing fourth
        ' marker means a negative longitude.
        If LatLon(SpaceLoc) = EncryptedStrings.Get(19380) Then
            iLat = (iLat * -1)
        End If
        Dim tmpStr As String = LatLon.Substring(SpaceLoc + 1)
        tmpStr = tmpStr.Substring(0, tmpStr.Length - 1)
        iLon = CInt(Val(tmpStr))

        If iLon = 0 Then
            iLon = 0
        ElseIf iLon = 180 Then
            iLon = 180
        End If
        If LatLon.Last = EncryptedStrings.Get(19386) Then
            iLon = (iLon * -1)
        End If
        Dim r As FPWpt
        Dim navfix As NavFix = FlightData.GetNavFix(New GeoPoint(iLat, iLon))

        If navfix Is Nothing Then
            If iLat = Math.Round(iLat, 0) AndAlso iLon = Math.Round(iLon, 0) Then
                r = AddNewWpt(iLat, iLon)
            Else : Return Nothing
            End If
        Else : r = New FPWpt(navfix)
        End If
        ' Every waypoint returned from this parser gets the same Via value.
        r.Via = EncryptedStrings.Get(19389)
        Return r
    End Function
    ''' <summary>
    ''' Parses coordinates that may carry decimal parts, returning Nothing when neither marker
    ''' string is present.
    ''' </summary>
    Friend Function GeoPointToFixedDecimalsFormat(LatLon As String) As FPWpt
        Dim iLat As Double
        Dim iLon As Double
        Dim SpaceLoc = LatLon.IndexOf(EncryptedStrings.Get(19377))

        If SpaceLoc < 2 Then
            SpaceLoc = LatLon.IndexOf(EncryptedStrings.Get(19380))
        End If
        If SpaceLoc = -1 Then Return Nothing

        iLat = CDbl(LatLon.Substring(0, SpaceLoc))
        ' More than two latitude digits are read as degrees followed by minutes. For example, 4530
        ' gives Round(45.3) = 45 plus Round(30/60, 1) = 0.5, which makes 45.5.
        If SpaceLoc > 2 Then
            Dim decMins As Double = CDbl(LatLon.Substring(2, SpaceLoc - 2))
            iLat = Math.Round(iLat / 100)
            If decMins > 0 Then iLat += Math.Round(decMins / 60, 1)
        End If

        ' Exact zero and the poles are nudged off their limit values (0 becomes 0.0001 and 90
        ' becomes 89.999); the same is done for longitude 0 and 180.
        If iLat = 0 Then
            iLat = 0.0001
        ElseIf iLat = 90 Then
            iLat = 89.999
        End If
        If LatLon(SpaceLoc) = EncryptedStrings.Get(19380) Then iLat *= -1

        Dim tmpStr As String = LatLon.Substring(SpaceLoc + 1)
        tmpStr = tmpStr.Substring(0, tmpStr.Length - 1)
        iLon = Val(tmpStr)
        ' Longitude digits beyond three are taken as hundredths of a degree, so 12045 becomes
        ' 120.45; no minutes conversion is done here.
        If tmpStr.Length > 3 Then iLon = Math.Round(iLon / 100, 2)

        If iLon = 0 Then
            iLon = 0.0001
        ElseIf iLon = 180 Then
            iLon = 179.999
        End If
        If LatLon.Last = EncryptedStrings.Get(19386) Then iLon *= -1

        Dim r As FPWpt
        Dim navfix As NavFix = FlightData.GetNavFix(New GeoPoint(iLat, iLon))

        If navfix Is Nothing Then
            ' Without a matching fix, a waypoint is created only when both values have at most two
            ' decimals. A nudged value such as 0.0001 fails this test, so the function returns
            ' Nothing.
            If iLat = Math.Round(iLat, 2) AndAlso iLon = Math.Round(iLon, 2) Then
                r = AddNewWpt(iLat, iLon)
            Else
                Return Nothing
            End If
        Else : r = New FPWpt(navfix)
        End If
        r.Via = EncryptedStrings.Get(19389)
        Return r
    End Function
    'Returns True if the flight plan has successfully loaded.
    Public Function ImportNavigraphFltPlan(Text As String) As Boolean
        ' Because ReadToEnd consumes the whole reader, the later ReadLine finds nothing left and
        ' returns Nothing.
        Dim strReader As New StringReader(Text)
        Dim strLine As String = strReader.ReadToEnd
        Try
            ' Tokens come from splitting on the separator string with empty entries dropped. The
            ' code then assumes token 0 is the departure airport, token 1 a possible SID, token 2
            ' the departure code and the last token the destination.
            Dim strArr As List(Of String) = strLine.Split(New String() {EncryptedStrings.Get(30668)}, StringSplitOptions.RemoveEmptyEntries).ToList
            strLine = strReader.ReadLine
            Dim deptRwyCodeFromFp As String
            Dim DEPCode As String
            If strLine IsNot Nothing AndAlso Not String.IsNullOrEmpty(strLine.Trim) Then
                'A CoI is present at the top of route text.
            Else
                'Try retrieve the DepartureAirport code and perhaps the procedure chosen.
                Dim DepartureAirportPlusProcedure As String = strArr(0).Trim.ToUpper
                'The String DepartureAirportPlusProcedure should contain DEP RWY.
                deptRwyCodeFromFp = ""
                ' Text after the first occurrence of the marker is taken as the departure runway,
                ' and the runway prefix is added when missing, so the runway text is always
                ' prefixed before it reaches CreateSIDPlan.
                If DepartureAirportPlusProcedure.Contains(EncryptedStrings.Get(32794)) Then
                    'Get DepartureAirport code.
                    DepartureAirportICAOCode = DepartureAirportPlusProcedure.Substring(0, DepartureAirportPlusProcedure.IndexOf(EncryptedStrings.Get(32794)))
                    'Get deptRWYCode
                    deptRwyCodeFromFp = DepartureAirportPlusProcedure.Substring(DepartureAirportPlusProcedure.IndexOf(EncryptedStrings.Get(32794)) + 1)
                    'Did we??
                    If Not String.IsNullOrEmpty(deptRwyCodeFromFp) Then
                        'Add 'RW' to the code if not already :
                        If Not deptRwyCodeFromFp.StartsWith(EncryptedStrings.Get(33800)) Then
                            deptRwyCodeFromFp = EncryptedStrings.Get(33800) & deptRwyCodeFromFp
                        End If
                    End If
                Else 'provides ONLY the DepartureAirport code.
                    DepartureAirportICAOCode = DepartureAirportPlusProcedure
                End If
                'Try get the DepartureAirport.
                DepartureAirport = FlightData.GetAirport(DepartureAirportICAOCode, True, True)

                Dim DestinationAirportPlusProcedure As String = strArr.Last
                'Will get the DestinationAirport code and the landing accordingly...
                'The String DestinationAirportPlusProcedure should contain DST... and perhaps some in the footprint of the RWY does make it.

                If DestinationAirportPlusProcedure.Contains(EncryptedStrings.Get(32794)) Then
                    ' When the destination token contains the marker, its first four characters
                    ' are the airport code and everything from index 5 onward is the runway or
                    ' procedure.
                    DestinationAirportICAOCode = DestinationAirportPlusProcedure.Substring(0, 4)

                    DestinationAirport = FlightData.GetAirport(DestinationAirportICAOCode, True, True)
                    If DestinationAirport IsNot Nothing Then
                        Try
                            Dim DestRwyCode As String = DestinationAirportPlusProcedure.Substring(5)
                            ' A leading digit means a bare runway number, which is prefixed and
                            ' set directly. Otherwise the text is split at another marker into a
                            ' transition name and an approach code.
                            If IsNumeric(DestRwyCode.First) Then 'cropped STAR Procedure??
                                Dim rw As Runway = DestinationAirport.GetRunway(EncryptedStrings.Get(33800) & DestRwyCode)
                                DestinationAirport.SetIFRArrivalRunway(rw, True)
                            Else
                                Dim destAppCode
                                Dim star
                                If DestRwyCode.Contains(EncryptedStrings.Get(8557)) Then
                                    star = DestRwyCode.Substring(0, DestRwyCode.IndexOf(EncryptedStrings.Get(8557)))
                                    destAppCode = DestRwyCode.Substring(DestRwyCode.IndexOf(EncryptedStrings.Get(8557)) + 1, DestRwyCode.Length - DestRwyCode.IndexOf(EncryptedStrings.Get(8557)) - 1)
                                Else
                                    destAppCode = DestRwyCode
                                    star = ""
                                End If
                                If Not String.IsNullOrEmpty(destAppCode) Then
                                    Dim App As FINALApproach = FlightData.GetApproach(destAppCode, DestinationAirportICAOCode)

                                    ActiveApproachPlan = New ApproachPlan(App)

                                    If Not String.IsNullOrEmpty(star) Then ActiveApproachPlan.SetTransition(star)
                                End If
                                ' The arrival runway is taken from the approach plan, so it stays
                                ' unset when no approach code was found.
                                If ActiveApproachPlan IsNot Nothing Then

                                    Dim rw As Runway = ActiveApproachPlan.Runway
                                    DestinationAirport.SetIFRArrivalRunway(rw, True)
                                End If
                            End If
                        Catch ex As Exception
                            ' Failures while resolving the destination procedure are traced and
                            ' ignored, leaving the airport loaded but the runway possibly unset.
                            Trace.WriteLine("with DestinationAirportICAOCode procedure code")
                            Trace.WriteLine(ex.ToString)
                        End Try
                    End If
                Else
                    'Then the FP ends with the DestinationAirport Code ONLY.
                    DestinationAirportICAOCode = DestinationAirportPlusProcedure.Trim.ToUpper
                    DestinationAirport = FlightData.GetAirport(DestinationAirportICAOCode, True, True)
                    If DestinationAirport IsNot Nothing Then
                        Try
                            ' A destination given without a procedure gets its IFR arrival runway
                            ' cleared.
                            DestinationAirport.SetIFRArrivalRunway(Nothing, False)
                        Catch ex As Exception
                            Trace.WriteLine("w/o DestinationAirportICAOCode procedure code")
                            Trace.WriteLine(ex.ToString)
                        End Try
                    End If
                End If
                'Delete irrelevant Strings within the list.
                Dim strRoute As String = strArr(1).Trim.ToUpper
                ' With fewer than three tokens, these index reads throw, and the outer Catch makes
                ' the import return False.
                DEPCode = strArr(2).Trim.ToUpper
                Dim SIDInRoute As SID = FlightData.GetSID(strRoute, DepartureAirport)
                If SIDInRoute IsNot Nothing Then 'Then we delete the SID name from the list!! We'll get it via the appropriate button.
                    ' Removing the SID token shifts every later index down by one, so the STAR
                    ' lookups below index the list after this removal.
                    strArr.RemoveAt(1)
                    'Creates an ActiveSIDPlan.
                    ActiveSIDPlan = DepartureAirport.CreateSIDPlan(deptRwyCodeFromFp, SIDInRoute.Name, DEPCode)
                End If

                ' The approach code is read from the second-to-last token and the STAR code from
                ' the third-to-last.
                Dim APPCode As String = strArr(strArr.Count - 2).Trim.ToUpper
                Dim STARCode As String = strArr(strArr.Count - 3).Trim.ToUpper
                Dim STARInRoute As STAR = FlightData.GetSTAR(APPCode, DestinationAirport)
                If STARInRoute IsNot Nothing Then 'Then we delete the Navfix in the list, previous to the DEST APP Code...
                    Dim NavfixInRoute As NavFix = FlightData.GetNearestNavFix(strArr(strArr.Count - 2).Trim.ToUpper, DestinationAirport.Position)
                    If NavfixInRoute Is Nothing Then
                        ' The approach token is removed only when no nav fix with that name lies
                        ' near the destination, so that a real fix keeps its place in the route.
                        strArr.RemoveAt(strArr.Count - 2)
                    End If
                    'Creates an ActiveSTARPlan.
                    ActiveSTARPlan = DestinationAirport.CreateSTARPlan(DestinationAirport.IFRArrivalRunway.Name, APPCode, STARCode)
                End If

                Dim WayPtToAdd As FPWpt = Nothing
                Dim AirwayCode As String = Nothing

                ' The loop skips index 0 (the departure) and the last index (the destination
                ' airport, added after the loop).
                For j = 1 To strArr.Count - 2 'The first item should be the Departure Airport route string/procedure
                    WayPtToAdd = Nothing
                    'Check first if the point is a Fix or an intersection... as it seems to be in the B.Navigra FP string descriptor.
                    If strArr(j).Length > 1 Then
                        Dim ReferencePoint As GeoPoint
                        ' Candidate fixes are measured from the last accepted waypoint, or from
                        ' the departure airport before any waypoint has been accepted.
                        If ActiveRouteWpts.Count > 0 Then
                            ReferencePoint = ActiveRouteWpts.Last.Position
                        Else
                            ReferencePoint = DepartureAirport.Position
                        End If
                        Dim nfx As NavFix = FlightData.GetNearestNavFix(strArr(j).Trim.ToUpper, ReferencePoint)
                        If nfx IsNot Nothing Then 'gets possible Inter or VOR
                            ' The nearest fix with this name is accepted when it is within 500 NM,
                            ' or the previous token is one character long. It is also accepted
                            ' within 2000 NM after an airway name, within 3000 NM when it turns
                            ' the track by less than 90 degrees, or after one of the four listed
                            ' airway codes.
                            If ReferencePoint.GetDistanceNM(nfx.Position) < 500 OrElse (strArr(j - 1).Length = 1 _
                                OrElse (ReferencePoint.GetDistanceNM(nfx.Position) < 2000 AndAlso Not String.IsNullOrEmpty(AirwayCode)) _
                                OrElse (ReferencePoint.GetDistanceNM(nfx.Position) < 3000 AndAlso AirwayCode IsNot Nothing AndAlso ActiveRouteWpts.Count > 1 AndAlso _
                                    Math.Abs(Geo.GetTurnToCourseDegrees(
                                        Geo.GetTrueCourseDegrees(ActiveRouteWpts(ActiveRouteWpts.Count - 2).Position, ActiveRouteWpts.Last.Position), _
                                        Geo.GetTrueCourseDegrees(ActiveRouteWpts.Last.Position, nfx.Position))) < 90) _
                               OrElse {"SE", "SW", "NE", "NW"}.Contains(AirwayCode)) Then
                                WayPtToAdd = New FPWpt(nfx)
                            ElseIf FlightData.GetAirway(strArr(j).Trim.ToUpper) IsNot Nothing Then
                                AirwayCode = strArr(j).Trim.ToUpper
                            End If
                        Else 'NOT a navfix type
                            If strArr(j).Length >= 7 Then
                                If IsNumeric(strArr(j).Substring(0)) Then
                                    WayPtToAdd = GeoPointToFixedDecimalsFormat(strArr(j).Trim.ToUpper)
                                    ' A numeric token of seven or more characters is parsed as a
                                    ' coordinate and jumps straight to the adding step, skipping
                                    ' the airway checks.
                                    GoTo ThisPoint
                                End If
                            End If
                            ' After the first token, any unresolved token other than the two
                            ' excluded ones is kept as an airway. So the five-character coordinate
                            ' branch is reached only at j = 1 or for those two tokens.
                            If j > 1 AndAlso strArr(j).Trim.ToUpper <> EncryptedStrings.Get(14671) AndAlso strArr(j).Trim.ToUpper <> "DCT" Then
                                AirwayCode = strArr(j).Trim.ToUpper

                            ElseIf strArr(j).Length = 5 Then
                                If IsNumeric(strArr(j).Replace(EncryptedStrings.Get(19377), "").Replace(EncryptedStrings.Get(19380), "").Replace(EncryptedStrings.Get(19383), "").Replace(EncryptedStrings.Get(19386), "")) Then
                                    Dim strArrJ As String = strArr(j)
                                    Dim geop As GeoPoint = MidStringFormatToGeoPoint(strArrJ)
                                    If geop IsNot Nothing Then
                                        WayPtToAdd = AddNewWpt(geop.Latitude.Value, geop.Longitude.Value)
                                        ' A suffix is appended to the identifier when no nav fix
                                        ' already has the generated identifier.
                                        If FlightData.GetNavFix(WayPtToAdd.Identifier, "") Is Nothing Then WayPtToAdd.Identifier &= EncryptedStrings.Get(43286)
                                    End If
                                End If

                            End If
                        End If
                    End If
ThisPoint:
                    If WayPtToAdd IsNot Nothing Then
                        'Generate Airway value...
                        If AirwayCode IsNot Nothing Then
                            WayPtToAdd.Via = AirwayCode
                            ' One airway value is replaced by the standard Via value. For others,
                            ' the airway segment between the previous waypoint and this one is
                            ' looked up and registered through AddAirway.
                            If WayPtToAdd.Via = EncryptedStrings.Get(43243) Then
                                WayPtToAdd.Via = EncryptedStrings.Get(19389)
                            Else
                                If ActiveRouteWpts.Count > 0 Then
                                    Dim lstActiveRouteWpt As FPWpt = ActiveRouteWpts.Last
                                    If lstActiveRouteWpt IsNot Nothing Then
                                        Try
                                            Dim AirwayObj As Airway = FlightData.GetAirway(WayPtToAdd.Via, lstActiveRouteWpt.Identifier, WayPtToAdd.Identifier)
                                            If AirwayObj IsNot Nothing Then AddAirway(lstActiveRouteWpt.Fix, WayPtToAdd.Fix, AirwayObj)
                                        Catch ex As Exception
                                            Trace.WriteLine("AirawyObj")
                                            Trace.WriteLine(ex.ToString)
                                        End Try
                                    End If
                                End If
                            End If
                            ' The airway is cleared after use, so it applies only to the single
                            ' leg ending at this waypoint.
                            AirwayCode = Nothing
                        End If
                        ' Consecutive waypoints with the same identifier are added only once.
                        If ActiveRouteWpts.Count = 0 OrElse (ActiveRouteWpts.Count > 0 AndAlso WayPtToAdd.Identifier <> ActiveRouteWpts.Last.Identifier) Then
                            ActiveRouteWpts.Add(WayPtToAdd)
                        End If
                    End If
                Next
                WayPtToAdd = New FPWpt(DestinationAirport)
                ' The destination airport is appended to Route directly rather than to
                ' ActiveRouteWpts.
                Route.Add(WayPtToAdd)
            End If
            Dim tmpCount = ActiveRouteWpts.Count
            Dim tmpRoute As New List(Of FPWpt)
            tmpRoute.AddRange(ActiveRouteWpts)
            ' The route is built from the collected waypoints only after all parsing has finished.
            BuildFPRoute(False)

            ImportNavigraphFltPlan = True
        Catch ex As Exception
            ' Any exception during parsing, such as too few tokens or a missing airport, is traced
            ' and makes the import report failure.
            Trace.WriteLine("AirawyObj")
            Trace.WriteLine(ex.ToString)
            Return False
        End Try
    End Function

End Class
