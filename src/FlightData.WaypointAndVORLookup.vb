' Looks up navigation objects in the shared FlightData collections (Airports, VORs, NDBs,
' NavFixes, ATCControllers) and turns identifiers or positions into FPWpt, VOR or display entries.
' GetNamesAlongPath walks a route and gathers short names of everything near each leg. GetWaypoint
' resolves an exact identifier and country code. GetNearestWaypoint resolves an identifier and
' asks the user through message boxes when an airport and a fix, or two nearby fixes, share it.
' The VOR helpers filter VORs by identifier, country code, numeric ID or distance.
Partial Public Class FlightData
    Public Shared Function GetNamesAlongPath(ByVal Route As List(Of FPWpt), ByVal PathWidthNM As Single) As List(Of String)
        If Route Is Nothing Then Return New List(Of String)
        Dim WpNames As New List(Of String)
        Try
            For i As Integer = 0 To Route.Count - 1
                ' The search centre is the waypoint itself with PathWidthNM as the width. When i <
                ' Route.Count - 2, the centre moves to the midpoint of the leg to the next
                ' waypoint, and the width becomes the larger of the leg length and PathWidthNM.
                ' For example, a 40 NM leg with PathWidthNM 10 searches 40 around the midpoint,
                ' while a 4 NM leg keeps 10.
                Dim tmpPathWidth As Single = PathWidthNM
                Dim tmpPos As GeoPoint = Route(i).Position
                If i < Route.Count - 2 Then
                    tmpPathWidth = CSng(Math.Max(Geo.GetDistanceNM(Route(i).Position, Route(i + 1).Position), PathWidthNM))
                    tmpPos = Geo.GetMidPoint(Route(i).Position, Route(i + 1).Position)
                End If
                ' Airports also count when they lie within NormalAPchanges NM of the centre, even
                ' if Geo.IsPointWithin rejects them.
                Dim tmpAPs = (From Ap In Airports Where ((Geo.IsPointWithin(Ap.Position, tmpPos, tmpPathWidth)) Or (Geo.GetDistanceNM(Ap.Position, tmpPos) <= NormalAPchanges)) Select Ap.FullNameStacked).Distinct.ToList
                Dim tmpVORs = (From Vor In VORs Where Geo.IsPointWithin(Vor.Position, tmpPos, tmpPathWidth) Select Vor.FullNameStacked).Distinct.ToList
                Dim tmpNDBs = (From Ndb In NDBs Where Geo.IsPointWithin(Ndb.Position, tmpPos, tmpPathWidth) Select Ndb.FullNameStacked).Distinct.ToList
                Dim tmpATCs = (From Control In ATCControllers Where Geo.IsPointWithin(Control.Position, tmpPos, tmpPathWidth) Select Control.Name).Distinct.ToList
                For Each ap As String In tmpAPs
                    ' Splits on commas, spaces and tabs and drops empty pieces. It keeps the first
                    ' three tokens joined by commas, so "A B C D" becomes "A,B,C". The Replace
                    ' calls then strip "Main" and "Country" wherever they occur in that text.
                    Dim tmpArr As String() = ap.Split(New String() {",", " ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
                    Dim tmpAp2 As String = String.Join(",", tmpArr.Take(3)).Replace("Main", "").Replace("Country", "")
                    WpNames.Add(tmpAp2)
                Next
                For Each Vor As String In tmpVORs
                    ' VOR and NDB names keep only their first two tokens.
                    Dim tmpArr As String() = Vor.Split(New String() {",", " ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
                    Dim tmpVOR2 As String = String.Join(",", tmpArr.Take(2))
                    WpNames.Add(tmpVOR2)
                Next
                For Each Ndb As String In tmpNDBs
                    Dim tmpArr As String() = Ndb.Split(New String() {",", " ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
                    Dim tmpNDB2 As String = String.Join(",", tmpArr.Take(2))
                    WpNames.Add(tmpNDB2)
                Next
                For Each Control As String In tmpATCs
                    Dim tmpArr As String() = Control.Split(New String() {",", " ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
                    Dim tmpATC2 As String = String.Join(",", tmpArr.Take(3)).Replace("Main", "").Replace("Country", "")
                    WpNames.Add(tmpATC2)
                Next
            Next
        Catch ex As Exception
            ' An exception ends the scan. It is written to Trace, and the names gathered before it
            ' are still returned.
            Trace.WriteLine("Error reading Land from .dat files")
            Trace.WriteLine(ex.ToString)
        End Try
        ' The same object can fall inside the areas of several legs, so duplicates are removed
        ' here.
        Return WpNames.Distinct.ToList
    End Function
    Public Shared Function GetWaypoint(ByVal Ident As String, ByVal CntryCode As String) As FPWpt
        ' Both the identifier and the country code are required. If either is empty, the function
        ' returns Nothing.
        If String.IsNullOrEmpty(Ident) OrElse String.IsNullOrEmpty(CntryCode) Then Return Nothing
        ' Uses an exact, case-sensitive match on both fields and takes the first hit.
        Dim EnrouteWp = (From Fix In NavFixes Where (Fix.Identifier = Ident) And (Fix.CountryCode = CntryCode) Select Fix).FirstOrDefault
        If EnrouteWp Is Nothing Then
            Return Nothing
        Else
            ' Airport, NDB/NDB_DME and VOR fixes are swapped for the fuller object from their own
            ' list, looked up with the same identifier and country code. Any other type is wrapped
            ' as the NavFix itself.
            Select Case EnrouteWp.Type
                Case NavFixType.Airport
                    Dim tmpAirport As Airport = GetAirport(Ident, CntryCode)
                    Return New FPWpt(tmpAirport)
                Case NavFixType.NDB, NavFixType.NDB_DME
                    Dim tmpNDB As NDB = GetNDB(Ident, CntryCode)
                    Return New FPWpt(tmpNDB)
                Case NavFixType.VOR
                    Dim tmpVOR As VOR = GetVOR(Ident, CntryCode)
                    Return New FPWpt(tmpVOR)
            End Select
            Return New FPWpt(EnrouteWp)
        End If
    End Function

    Public Shared Function GetNearestWaypoint(ByVal Ident As String, ByVal Pos As GeoPoint) As FPWpt
        Dim FoundFix As NavFix
        ' With a position, the fix of this identifier nearest to it is used. Without one, the
        ' lookup runs with an empty country code.
        If Pos IsNot Nothing Then
            FoundFix = GetNearestNavFix(Ident, Pos)
        Else
            FoundFix = GetNavFix(Ident, "")
        End If
        ' If the first airport lookup fails and the identifier has exactly three characters, the
        ' lookup is retried with the first flag set to True.
        Dim FoundAP = GetAirport(Ident, False, True)
        If Ident.Length = 3 And FoundAP Is Nothing Then FoundAP = GetAirport(Ident, True, True)
        Dim FoundWpt As FPWpt = Nothing
        If FoundAP IsNot Nothing AndAlso FoundFix IsNot Nothing Then
            ' Both an airport and a non-airport fix matched. Yes keeps the fix, No keeps the
            ' airport, and Cancel returns Nothing. If the fix is itself an airport, no question is
            ' asked.
            If FoundFix.Type <> NavFixType.Airport Then
                ' &H40000 = MB_TOPMOST
                Dim res = MsgBox("Ident: " & [Enum].GetName(GetType(NavFixType), FoundFix.Type) & " found, neab airport " &
                          FoundAP.Identifier & "." & vbNewLine & "Please select '" & [Enum].GetName(GetType(NavFixType), FoundFix.Type) & "'.",
                          MsgBoxStyle.YesNoCancel Or CType(&H40000, MsgBoxStyle), "GetNearestWaypoint")
                If res = MsgBoxResult.No Then
                    FoundWpt = New FPWpt(FoundAP)
                    Return FoundWpt
                ElseIf res = MsgBoxResult.Yes Then
                    FoundWpt = New FPWpt(FoundFix)
                    Return FoundWpt
                ElseIf res = MsgBoxResult.Cancel Then
                    Return Nothing
                End If
            End If
        End If
        ' When there is no conflict, an airport match wins over a fix.
        If FoundAP IsNot Nothing Then
            FoundWpt = New FPWpt(FoundAP)
            Return FoundWpt
        ElseIf FoundFix IsNot Nothing Then
            ' Fixes with the same identifier within 25 NM of the found fix are sorted nearest
            ' first, and the closest becomes the default.
            Dim CloseFixes = GetNearbyNavFixes(Ident, FoundFix.Position, 25).OrderBy(Function(f) Geo.GetDistanceNM(FoundFix.Position, f.Position)).ToList
            Dim CurrFix As NavFix = FoundFix
            If CloseFixes.Count > 0 Then CurrFix = CloseFixes(0)
            ' With two or more candidates, Yes keeps the closest, No takes the second and Cancel
            ' returns Nothing. Candidates beyond the second are never offered.
            If CloseFixes.Count > 1 Then
                Dim res = MsgBox("Ident: " & CloseFixes.Count & " Fixes found, closest '" & Ident.ToUpper & "'-" &
                          "identifiers of types " & [Enum].GetName(GetType(NavFixType), CloseFixes(0).Type) & " and " &
                          [Enum].GetName(GetType(NavFixType), CloseFixes(1).Type) & "." & vbNewLine &
                          "Please select '" & [Enum].GetName(GetType(NavFixType), CloseFixes(0).Type) & "'.",
                          MsgBoxStyle.YesNoCancel Or CType(&H40000, MsgBoxStyle), "GetNearestWaypoint")
                If res = MsgBoxResult.No Then
                    CurrFix = CloseFixes(1)
                ElseIf res = MsgBoxResult.Cancel Then
                    Return Nothing
                End If
            End If
            If CurrFix IsNot Nothing Then
                ' An airport-type fix is replaced by the airport object. If that lookup fails, the
                ' fix itself is wrapped at the next step.
                If CurrFix.Type = NavFixType.Airport Then
                    FoundAP = GetAirport(Ident, True, True)
                    If FoundAP IsNot Nothing Then
                        FoundWpt = New FPWpt(FoundAP)
                    End If
                Else
                    FoundWpt = New FPWpt(CurrFix)
                End If
                If FoundWpt Is Nothing Then FoundWpt = New FPWpt(CurrFix)
            End If
        End If
        Return FoundWpt
    End Function

    Public Shared Function GetNearestVOR(ByVal Position As GeoPoint, ByVal MaxRangeNM As Integer) As VOR
        ' Returns the VOR inside MaxRangeNM that is nearest by Position.DistanceTo, or Nothing if
        ' there is none in range.
        Return (From Vor In VORs Where Geo.IsPointWithin(Vor.Position, Position, MaxRangeNM) Select Vor Order By Position.DistanceTo(Vor.Position)).FirstOrDefault
    End Function
    Public Shared Function GetNearestVOR(ByVal Ident As String, ByVal Pos As GeoPoint) As VOR
        ' Matches the identifier case-insensitively and returns the match nearest to Pos, with no
        ' range limit.
        Return (From VOR In VORs Where VOR.Identifier.ToUpper = Ident.ToUpper Order By CSng(Geo.GetDistanceNM(Pos, VOR.Position))).FirstOrDefault
    End Function
    Public Shared Function GetVORFreqsWithinRange(ByVal Pos As GeoPoint, ByVal RangeNM As Integer) As List(Of FreqDisplay)
        Dim res As New List(Of FreqDisplay)
        Dim NbyVORs As List(Of VOR) = GetVORsWithinRange(Pos, RangeNM)
        If NbyVORs.Count > 0 Then
            For Each Vor In NbyVORs
                ' FullName is filled with the stacked name as well. Tag keeps the VOR so a caller
                ' can get back to the source object.
                Dim vorfreq As New FreqDisplay With {.Frequency = Vor.Frequency.Value, .FullNameStacked = Vor.FullNameStacked,
                    .FullName = Vor.FullNameStacked, .ShortName = Vor.Identifier, .Tag = Vor}
                res.Add(vorfreq)
            Next
        End If
        Return res
    End Function
    Public Shared Function GetVOR(ByVal Identifier As String, Optional CntryCode As String = "") As VOR
        If String.IsNullOrEmpty(CntryCode) Then
            ' Without a country code, the first case-sensitive identifier match is returned. Any
            ' VORs elsewhere that share the identifier are ignored.
            Return (From VOR In VORs Where VOR.Identifier = Identifier Select VOR).FirstOrDefault
        Else
            Return (From Vor In VORs Where (Vor.Identifier = Identifier) And (Vor.CountryCode = CntryCode) Select Vor).FirstOrDefault
        End If
    End Function

    Public Shared Function GetNearbyVOR(ByVal Identifier As String, ByVal Pos As GeoPoint, ByVal RangeNM As Integer) As VOR
        ' Matches the identifier case-insensitively within RangeNM of Pos and returns the first
        ' match in list order, not the nearest.
        Dim res = (From VOR In VORs Where VOR.Identifier.ToUpper = Identifier.ToUpper And Geo.GetDistanceNM(Pos, VOR.Position) <= RangeNM Select VOR).FirstOrDefault
        Return res
    End Function
    Public Shared Function GetNearbyVORs(ByVal Identifier As String, ByVal Pos As GeoPoint, ByVal RangeNM As Integer) As List(Of VOR)
        ' Applies the same filter as GetNearbyVOR but returns every match, or an empty list.
        Dim res = (From VOR In VORs Where VOR.Identifier.ToUpper = Identifier.ToUpper And Geo.GetDistanceNM(Pos, VOR.Position) <= RangeNM Select VOR).ToList
        Return res
    End Function
    Public Shared Function GetVOR(ByVal Id As Integer) As VOR
        ' Looks up a VOR by its numeric ID and returns Nothing when no ID matches.
        Return (From Vor In VORs Where Vor.ID = Id Select Vor).FirstOrDefault
    End Function
End Class
