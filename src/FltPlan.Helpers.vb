Imports System.ComponentModel

''' <summary>
''' Helpers of the plan the other pieces call: departure and destination by code, lat/long
''' waypoint names, leg speeds, the great-circle points and the export filters.
''' Speeds are knots, altitudes feet, distances NM.
''' </summary>
Partial Public Class FltPlan

#Region "Names and texts"
    Friend Const TOD_Identifier As String = "TOD"
    ''' <summary>
    ''' Identifier of a point the user placed without naming it.
    ''' </summary>
    Friend Const NoNameEnteredByUser As String = "USER WPT"
    ''' <summary>
    ''' Identifier of the plan's own points that the waypoint list does not show (the TOD fix).
    ''' </summary>
    Friend Const FP_WaypointList_Waypoint_InvisibleName As String = "TOD"
    Friend Const FP_STAR_DirectFlightCode As String = "DCT"
    Friend Const DCT As String = "DCT"
    Friend Const DUMMY As String = "DUMMY"
    ''' <summary>
    ''' Separator between the items of an exported company-route record (items are split on a
    ''' space when read back).
    ''' </summary>
    Friend Const PERIOD As String = " "
    Friend Const NEWLINE As String = vbCrLf
    Friend Const PREFIX_COMMENTS As String = "//"
    Friend Const REMARKS_MARK_CONDOR_FLIGHTPLAN As String = "Company route exported from the flight plan"
    Friend Const TXT_PREFIX_RUNWAY As String = "RW"
    Friend Const PHRASE_SUCCESSFULLY_EXPORTED_FLIGHTPLAN_TO_A320_CORTE As String = "Flight plan exported as company route "
    ''' <summary>
    ''' Via names that mean a direct leg rather than an airway.
    ''' </summary>
    Friend Shared ReadOnly WaypointsListDirectVIAs As String() = {"DCT", "DIRECT", "-", ""}
#End Region

    ''' <summary>
    ''' Set while the descent is being placed: once the TOD is found the waypoints before it go
    ''' back to cruise.
    ''' </summary>
    Private HaveToCalculateDescent As Boolean

#Region "Departure and destination"

    Private Sub AddOrigin(ByVal Icao As String, Optional ByVal BuildFPL As Boolean = True)
        SetDepartureAirport(Icao, BuildFPL)
    End Sub

    Private Sub AddDestination(ByVal Icao As String, Optional ByVal BuildFPL As Boolean = True)
        SetDestinationAirport(Icao, BuildFPL)
    End Sub

    Private Sub SetDeparture(ByVal Icao As String, Optional ByVal BuildFPL As Boolean = True)
        SetDepartureAirport(Icao, BuildFPL)
    End Sub

    Private Sub SetArrivalAirport(ByVal Icao As String, Optional ByVal BuildFPL As Boolean = True)
        SetDestinationAirport(Icao, BuildFPL)
    End Sub

    Private Sub SetDepartureAirportByCode(ByVal Icao As String, Optional ByVal BuildFPL As Boolean = True)
        SetDepartureAirport(Icao, BuildFPL)
    End Sub

    Private Sub SetDestinationAirportByCode(ByVal Icao As String, Optional ByVal BuildFPL As Boolean = True)
        SetDestinationAirport(Icao, BuildFPL)
    End Sub

    ''' <summary>
    ''' Removes the departure airport (and its SID) from the plan.
    ''' </summary>
    Public Sub RemoveDepartureAirport(ByVal Icao As String, Optional ByVal BuildFPL As Boolean = True)
        SetDepartureAirport(DirectCast(Nothing, Airport), BuildFPL)
    End Sub

    ''' <summary>
    ''' Removes the destination airport (and its STAR and approach) from the plan.
    ''' </summary>
    Public Sub RemoveDestinationAirport(ByVal Icao As String, Optional ByVal BuildFPL As Boolean = True)
        SetDestinationAirport(DirectCast(Nothing, Airport), BuildFPL)
    End Sub

    ''' <summary>
    ''' After a waypoint went in at either end of the route: the airports are taken again from the
    ''' route's ends and the change is announced.
    ''' </summary>
    Private Sub UpdatePlanFromRouteChange()
        GetDepTopArrAirport()
        RaiseEvent FltPlanChanged(Me, New PropertyChangedEventArgs("Route"))
    End Sub

#End Region

#Region "Lat/long waypoints"

    ''' <summary>
    ''' Five-character lat/long name (as 5040N) of a position, from its whole degrees.
    ''' </summary>
    Private Function GetIdentFromLatLon(ByVal Lat As Double, ByVal Lon As Double) As String
        Return BuildLatLongComponent(CInt(Math.Round(Lat)), CInt(Math.Round(Lon)))
    End Function

    Private Function CreateNewIdent(ByVal Lat As Double, ByVal Lon As Double) As String
        Return GetIdentFromLatLon(Lat, Lon)
    End Function

    Private Function LatLonToWptName(ByVal Lat As Double, ByVal Lon As Double) As String
        Return GetIdentFromLatLon(Lat, Lon)
    End Function

    ''' <summary>
    ''' Seconds text of a position: latitude and longitude in whole seconds with hemisphere
    ''' letters, as N0503000W0013000 for 50°30'N 1°30'W.
    ''' </summary>
    Private Function GeoPointMaxDecimalsToSecString(ByVal LatSec As Double, ByVal LonSec As Double) As String
        Return SecondsToText(LatSec, "N", "S", 2) & SecondsToText(LonSec, "E", "W", 3)
    End Function

    Private Shared Function SecondsToText(ByVal Sec As Double, ByVal Pos As String, ByVal Neg As String, ByVal DegDigits As Integer) As String
        Dim hemi = If(Sec < 0, Neg, Pos)
        Dim s As Long = CLng(Math.Round(Math.Abs(Sec)))
        Dim d = s \ 3600, m = (s Mod 3600) \ 60, ss = s Mod 60
        Return hemi & d.ToString.PadLeft(DegDigits, "0"c) & m.ToString("00") & ss.ToString("00")
    End Function

    ''' <summary>
    ''' Five-character lat/long name (5040N, 50N40 ...) to a position; Nothing if not one.
    ''' </summary>
    Private Function GetGeoPointFromLatLongCode(ByVal Code As String) As GeoPoint
        If String.IsNullOrEmpty(Code) Then Return Nothing
        Return ParseLatLong(Code.Trim.ToUpper)
    End Function

    Private Function GetGeoPointFromSimSTR(ByVal Code As String) As GeoPoint
        Return GetGeoPointFromLatLongCode(Code)
    End Function

    Private Function MidStringFormatToGeoPoint(ByVal Code As String) As GeoPoint
        Return GetGeoPointFromLatLongCode(Code)
    End Function

    ''' <summary>
    ''' A user waypoint at a position, named by its lat/long name.
    ''' </summary>
    Private Function GetFPWptFromLatandLon(ByVal Lat As Double, ByVal Lon As Double) As FPWpt
        Dim ident = GetIdentFromLatLon(Lat, Lon)
        Return New FPWpt(ident, New GeoPoint(CSng(Lat), CSng(Lon)), FPWaypointType.UserDefined) With {
            .OwnerType = FPWptOwnerType.Route, .Via = DCT}
    End Function

    Private Function GetLatLonFPWpt(ByVal Lat As Double, ByVal Lon As Double) As FPWpt
        Return GetFPWptFromLatandLon(Lat, Lon)
    End Function

    Private Function BuildLatLongFPWPT(ByVal Lat As Integer, ByVal Lon As Integer) As FPWpt
        Return GetFPWptFromLatandLon(Lat, Lon)
    End Function

    ''' <summary>
    ''' Reads a long lat/long text into degrees: "50N020W", "5030N02015W", "503000N0201500W"
    ''' (degrees, minutes, seconds; latitude first). Nothing when it is not one.
    ''' </summary>
    Private Shared Function ParseLongLatLonText(ByVal Text As String) As GeoPoint
        If String.IsNullOrEmpty(Text) Then Return Nothing
        Dim t = Text.Trim.ToUpper
        Dim iLat = t.IndexOfAny({"N"c, "S"c})
        If iLat < 2 Then Return Nothing
        Dim rest = t.Substring(iLat + 1)
        Dim iLon = rest.IndexOfAny({"E"c, "W"c})
        If iLon < 3 OrElse iLon <> rest.Length - 1 Then Return Nothing
        Dim lat = DegText(t.Substring(0, iLat), 2)
        Dim lon = DegText(rest.Substring(0, iLon), 3)
        If Double.IsNaN(lat) OrElse Double.IsNaN(lon) OrElse lat > 90 OrElse lon > 180 Then Return Nothing
        If t(iLat) = "S"c Then lat = -lat
        If rest(iLon) = "W"c Then lon = -lon
        Return New GeoPoint(CSng(lat), CSng(lon))
    End Function

    Private Shared Function DegText(ByVal Digits As String, ByVal DegDigits As Integer) As Double
        Dim v As Double
        If Not Double.TryParse(Digits, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) Then Return Double.NaN
        Dim intPart = Digits.Split("."c)(0)
        If intPart.Length <= DegDigits Then Return v
        Dim deg = Val(intPart.Substring(0, DegDigits))
        Dim minSec = intPart.Substring(DegDigits)
        Dim frac As Double = 0
        If Digits.Contains(".") Then frac = Val("0." & Digits.Split("."c)(1))
        If minSec.Length <= 2 Then Return deg + (Val(minSec) + frac) / 60
        Return deg + Val(minSec.Substring(0, 2)) / 60 + (Val(minSec.Substring(2)) + frac) / 3600
    End Function

    ''' <summary>
    ''' A waypoint from a long lat/long text (see ParseLongLatLonText); Nothing if not one.
    ''' </summary>
    Private Function ParseLatLongFPWPT(ByVal Text As String) As FPWpt
        Dim pt = ParseLongLatLonText(Text)
        If pt Is Nothing Then Return Nothing
        Return GetFPWptFromLatandLon(pt.Latitude.Value, pt.Longitude.Value)
    End Function

    ''' <summary>
    ''' A waypoint from a seven-character real-world plan code such as 50N020W.
    ''' </summary>
    Private Function GetFPWptFromRWWptCode(ByVal Code As String) As FPWpt
        Return ParseLatLongFPWPT(Code)
    End Function

    ''' <summary>
    ''' A waypoint from a radial/lat-long text of a simulator plan; Nothing if it can't be read.
    ''' </summary>
    Private Function GetRadialFPWpt(ByVal Text As String) As FPWpt
        Return ParseLatLongFPWPT(Text)
    End Function

    ''' <summary>
    ''' A seven-character user waypoint (lat/long code) of an imported plan; Nothing if not one.
    ''' </summary>
    Private Function GetUserWpt(ByVal Code As String) As FPWpt
        Return ParseLatLongFPWPT(Code)
    End Function

    ''' <summary>
    ''' A seven-character lat/long code shortened to the five-character name an FMS takes.
    ''' </summary>
    Private Function InsertIntoFMSName(ByVal Code As String) As String
        Dim pt = ParseLongLatLonText(Code)
        If pt Is Nothing Then Return Code
        Return GetIdentFromLatLon(pt.Latitude.Value, pt.Longitude.Value)
    End Function

    ''' <summary>
    ''' Name of a waypoint for plan files: its identifier without spaces, or its lat/long name
    ''' when it has none.
    ''' </summary>
    Private Function GetFixName(ByVal Wpt As FPWpt) As String
        If Wpt Is Nothing Then Return ""
        If Not String.IsNullOrEmpty(Wpt.Identifier) AndAlso Wpt.Identifier.Trim <> "" Then Return Wpt.Identifier.Trim.Replace(" ", "")
        If Wpt.Position Is Nothing OrElse Wpt.Position.IsEmpty Then Return ""
        Return GetIdentFromLatLon(Wpt.Position.Latitude.Value, Wpt.Position.Longitude.Value)
    End Function

    ''' <summary>
    ''' Identifier of a user point for a plan file: letters and digits only, at most 5.
    ''' </summary>
    Private Function GetProperCarbonIdent(ByVal Wpt As FPWpt) As String
        Dim s = New String(GetFixName(Wpt).Where(Function(c) Char.IsLetterOrDigit(c)).ToArray).ToUpper
        If s.Length > 5 Then s = s.Substring(0, 5)
        Return s
    End Function

    ''' <summary>
    ''' "lat,lon" of a waypoint in decimal degrees (invariant culture).
    ''' </summary>
    Private Function WptLatLonToString(ByVal Wpt As FPWpt) As String
        If Wpt Is Nothing OrElse Wpt.Position Is Nothing OrElse Wpt.Position.IsEmpty Then Return ""
        Return Wpt.Position.Latitude.Value.ToString("0.000000", Globalization.CultureInfo.InvariantCulture) & "," &
            Wpt.Position.Longitude.Value.ToString("0.000000", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Elevation in whole feet, signed, six digits (+001234).
    ''' </summary>
    Private Function FormatElevation(ByVal ElevFt As Double) As String
        Dim v As Integer = CInt(Math.Round(ElevFt))
        Return If(v < 0, "-", "+") & Math.Abs(v).ToString("000000")
    End Function

    ''' <summary>
    ''' Position in the PMDG route format: "N47 27.0 W122 18.5" style degrees and decimal minutes
    ''' (the caller writes the leading hemisphere letter of the latitude).
    ''' </summary>
    Private Function ConvertPositionToPMDG(ByVal Pos As GeoPoint) As String
        If Pos Is Nothing OrElse Pos.IsEmpty Then Return ""
        Dim lat = Math.Abs(Pos.Latitude.Value), lon = Math.Abs(Pos.Longitude.Value)
        Dim latTxt = Math.Floor(lat).ToString("00") & " " & ((lat - Math.Floor(lat)) * 60).ToString("00.0", Globalization.CultureInfo.InvariantCulture)
        Dim lonTxt = Math.Floor(lon).ToString("000") & " " & ((lon - Math.Floor(lon)) * 60).ToString("00.0", Globalization.CultureInfo.InvariantCulture)
        Return latTxt & " " & If(Pos.Longitude.Value < 0, "W", "E") & lonTxt
    End Function

    ''' <summary>
    ''' A record name not yet in Existing: Name with the lowest free number appended.
    ''' </summary>
    Private Function GenerateUniqueID(ByVal Name As String, ByVal Existing As IEnumerable(Of String)) As String
        Dim n As Integer = 1
        Dim candidate = Name & n.ToString("00")
        While Existing.Contains(candidate)
            n += 1
            candidate = Name & n.ToString("00")
        End While
        Return candidate
    End Function

#End Region

#Region "Route building"

    ''' <summary>
    ''' Inserts airway waypoints at Index, leaving out any that repeat the waypoint before them,
    ''' and returns how many went in.
    ''' </summary>
    Public Function InsertAirwayWaypoints(ByVal Wpts As List(Of FPWpt), ByVal Index As Integer) As Integer
        If Wpts Is Nothing Then Return 0
        If Index < 0 Then Index = 0
        If Index > ActiveRouteWpts.Count Then Index = ActiveRouteWpts.Count
        Dim prevIdent As String = If(Index > 0, ActiveRouteWpts(Index - 1).Identifier, Nothing)
        Dim count As Integer = 0
        For Each w In Wpts
            If w Is Nothing OrElse w.Identifier = prevIdent Then Continue For
            ActiveRouteWpts.Insert(Index + count, w)
            prevIdent = w.Identifier
            count += 1
        Next
        Return count
    End Function

    ''' <summary>
    ''' Splits every route leg longer than GCRLegDistance into equal great-circle parts, so a long
    ''' flight follows the great circle.
    ''' </summary>
    Private Sub BuildGCRWayPoints()
        If GCRLegDistance <= 0 Then Exit Sub
        Dim added As New HashSet(Of FPWpt)
        For i As Integer = Route.Count - 1 To 1 Step -1
            Dim fromPt = Route(i - 1).Position, toPt = Route(i).Position
            If fromPt Is Nothing OrElse toPt Is Nothing OrElse fromPt.IsEmpty OrElse toPt.IsEmpty Then Continue For
            Dim dist = Geo.GetDistanceNM(fromPt, toPt)
            If dist <= GCRLegDistance Then Continue For
            Dim parts As Integer = CInt(Math.Ceiling(dist / GCRLegDistance))
            For k As Integer = parts - 1 To 1 Step -1
                Dim pt = Geo.GetIntermediatePoint(fromPt, toPt, CSng(k / parts))
                Dim gw = GetFPWptFromLatandLon(pt.Latitude.Value, pt.Longitude.Value)
                gw.Type = FPWaypointType.UnNamed
                gw.OwnerType = Route(i).OwnerType
                gw.MagVar = Route(i).MagVar
                gw.TargetAltitude = CruiseAltitude
                Route.Insert(i, gw)
                added.Add(gw)
            Next
        Next
        If added.Count = 0 Then Exit Sub
        ' Relink, and give the new legs (those ending at or starting from a new point) their track
        ' and length; the other legs keep theirs.
        For i As Integer = 1 To Route.Count - 1
            Route(i).PreviousWaypoint = Route(i - 1)
            Route(i - 1).SubsequentWaypoint = Route(i)
            If added.Contains(Route(i)) OrElse added.Contains(Route(i - 1)) Then
                Route(i).TrackDistance = CSng(Geo.GetDistanceNM(Route(i - 1).Position, Route(i).Position))
                Route(i).Track = CInt(Geo.GetMagneticCourseDegrees(Route(i - 1).Position, Route(i).Position, Route(i).MagVar))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Makes sure the active SID has its waypoints, built from the departure airport.
    ''' </summary>
    Private Sub InitActiveSIDPlanWPts()
        If ActiveSIDPlan Is Nothing Then Exit Sub
        If ActiveSIDPlan.ActiveWaypoints Is Nothing OrElse ActiveSIDPlan.ActiveWaypoints.Count < 2 Then
            If DepartureAirport IsNot Nothing Then ActiveSIDPlan.InitSID(DepartureAirport)
        End If
    End Sub

    ''' <summary>
    ''' Keeps LastSIDAltContrainedWpt on the last SID waypoint with an at-or-below (or window)
    ''' limit.
    ''' </summary>
    Private Sub updateLastSIDAtOrBelowWptProperty()
        If ActiveSIDPlan Is Nothing OrElse ActiveSIDPlan.ActiveWaypoints Is Nothing Then
            _LastSIDAltContrainedWpt = Nothing
            Exit Sub
        End If
        _LastSIDAltContrainedWpt = ActiveSIDPlan.AtBelowOrBetweenAltitudeConstrainedWaypoints.LastOrDefault
    End Sub

    ''' <summary>
    ''' Index in the SID of the thrust-reduction point: the first SID waypoint at or above 1500 ft
    ''' above the departure airport, -1 if none.
    ''' </summary>
    Private Function CalcSIDThrustRedAlt() As Integer
        If ActiveSIDPlan Is Nothing OrElse ActiveSIDPlan.ActiveWaypoints Is Nothing Then Return -1
        Dim elev As Integer = 0
        If DepartureAirport IsNot Nothing AndAlso DepartureAirport.Elevation.HasValue Then elev = CInt(DepartureAirport.Elevation.Value)
        Return ActiveSIDPlan.ActiveWaypoints.FindIndex(Function(w) w.TargetAltitude >= elev + 1500)
    End Function

    ''' <summary>
    ''' Altitude at which the arrival starts: the transition altitude of the destination (18000 ft
    ''' where it is not known), not above the cruise altitude.
    ''' </summary>
    Private Function GetTransitionAlt() As Integer
        Dim alt As Integer = 18000
        If DestinationAirport IsNot Nothing Then
            Dim t = DestinationAirport.TransitionAltitudeFt
            If t > 0 Then alt = t
        End If
        If CruiseAltitude > 0 Then alt = Math.Min(alt, CruiseAltitude)
        Return alt
    End Function

    ''' <summary>
    ''' After the TOD was placed: every leg's time is worked out again from its distance and speed
    ''' and the plan's time and distance are summed.
    ''' </summary>
    Private Sub DoTODAdjustments()
        PlanETE = TimeSpan.Zero
        For i As Integer = 0 To Route.Count - 1
            If i > 0 AndAlso Route(i).TargetSpeed = 0 Then Route(i).TargetSpeed = CInt(GetDefaultTargetSpeed())
            Route(i).CalcETE()
            PlanETE = PlanETE.Add(Route(i).TrackETE)
        Next
    End Sub

#End Region

#Region "Speeds"

    ''' <summary>
    ''' The plan's cruise speed (250 kt when the plan has none).
    ''' </summary>
    Private Function GetDefaultTargetSpeed() As Integer
        If PlanGrndSpeed > 0 Then Return CInt(PlanGrndSpeed)
        Return 250
    End Function

    ''' <summary>
    ''' The aircraft's ground speed while airborne, otherwise the plan's speed.
    ''' </summary>
    Private Function GetActualGrndSpeedOrAvg() As Integer
        If gAcft IsNot Nothing AndAlso Not gAcft.OnGround AndAlso gAcft.GSKts > 0 Then Return CInt(gAcft.GSKts)
        Return GetDefaultTargetSpeed()
    End Function

    ''' <summary>
    ''' Indicated climb speed: 250 kt below 10000 ft, the plan speed above (not above 250 when the
    ''' plan is slower).
    ''' </summary>
    Private Function CalculateClimbIAS() As Integer
        Return Math.Min(GetDefaultTargetSpeed(), 250)
    End Function

    ''' <summary>
    ''' Speed on the leg from Wpt to NextWpt: the plan speed, not above the speed limit of either
    ''' waypoint, and not above 250 kt when the leg is below 10000 ft.
    ''' </summary>
    Private Function GetRouteSpeedRestriction(ByVal Wpt As FPWpt, ByVal NextWpt As FPWpt) As Integer
        Dim spd As Integer = GetDefaultTargetSpeed()
        If Wpt IsNot Nothing AndAlso Wpt.MaxSpeed > 0 Then spd = Math.Min(spd, Wpt.MaxSpeed)
        If NextWpt IsNot Nothing AndAlso NextWpt.MaxSpeed > 0 Then spd = Math.Min(spd, NextWpt.MaxSpeed)
        Dim lowAlt As Boolean = (Wpt IsNot Nothing AndAlso Wpt.TargetAltitude < 10000) OrElse
                                (NextWpt IsNot Nothing AndAlso NextWpt.TargetAltitude > 0 AndAlso NextWpt.TargetAltitude < 10000)
        If lowAlt Then spd = Math.Min(spd, 250)
        Return spd
    End Function

    ''' <summary>
    ''' Speed when the leg descends through 10000 ft: the speed the waypoint allows, kept to 250 kt
    ''' from the next waypoint's altitude on.
    ''' </summary>
    Private Function CalcSpeedForAltitudeTransition(ByVal Wpt As FPWpt, ByVal NextWpt As FPWpt) As Integer
        Return GetRouteSpeedRestriction(Wpt, NextWpt)
    End Function

    Private Function CalcSegmentTargetSpeed(ByVal Wpt As FPWpt, ByVal NextWpt As FPWpt) As Integer
        Return GetRouteSpeedRestriction(Wpt, NextWpt)
    End Function

    Private Function GetBestTargetSpeed(ByVal Wpt As FPWpt, ByVal NextWpt As FPWpt) As Integer
        Return GetRouteSpeedRestriction(Wpt, NextWpt)
    End Function

    Private Function SetTargetSpeed(ByVal Wpt As FPWpt, ByVal NextWpt As FPWpt) As Integer
        Return GetRouteSpeedRestriction(Wpt, NextWpt)
    End Function

    ''' <summary>
    ''' Highest speed aloft on the leg (above 10000 ft only the waypoints' limits apply).
    ''' </summary>
    Private Function GetMaxAutoSpeedAloft(ByVal Wpt As FPWpt, ByVal NextWpt As FPWpt) As Integer
        Return GetRouteSpeedRestriction(Wpt, NextWpt)
    End Function

    ''' <summary>
    ''' Speed when the next waypoint is lower: the leg speed, and at most 250 kt once the next
    ''' waypoint is below 10000 ft.
    ''' </summary>
    Private Function GetSpeedIfDecreasingAltitudeWithin1Wpt(ByVal Wpt As FPWpt, ByVal NextWpt As FPWpt) As Integer
        Return GetRouteSpeedRestriction(Wpt, NextWpt)
    End Function

    ''' <summary>
    ''' Speed towards an approach: 250 kt at most, 210 kt on the approach itself, 180 kt when the
    ''' next waypoint is the runway; waypoint speed limits still apply.
    ''' </summary>
    Private Function CalcApproachSpeed(ByVal Wpt As FPWpt, ByVal NextWpt As FPWpt) As Integer
        Dim spd = Math.Min(GetRouteSpeedRestriction(Wpt, NextWpt), 250)
        If NextWpt IsNot Nothing Then
            If NextWpt.OwnerType = FPWptOwnerType.APPR Then spd = Math.Min(spd, 210)
            If NextWpt.Type = FPWaypointType.Runway Then spd = Math.Min(spd, 180)
        End If
        Return spd
    End Function

    ''' <summary>
    ''' Gives every waypoint without a speed the leg speed (see GetRouteSpeedRestriction).
    ''' </summary>
    Private Sub SetPlanSpeed()
        For i As Integer = 0 To Route.Count - 1
            If Route(i).TargetSpeed = 0 OrElse Route(i).TargetSpeedCalculated Then
                Route(i).TargetSpeed = GetRouteSpeedRestriction(Route(i), If(i < Route.Count - 1, Route(i + 1), Nothing))
                Route(i).TargetSpeedCalculated = True
            End If
        Next
    End Sub

#End Region

#Region "Export filters"

    ''' <summary>
    ''' Route waypoints written to an exported plan: marked to include, not plan-internal (TOD,
    ''' leg ends without a name) and with a position.
    ''' </summary>
    Private Function IsExportableRouteWpt(ByVal Wpt As FPWpt) As Boolean
        If Wpt Is Nothing OrElse Not Wpt.Include Then Return False
        If Wpt.Type = FPWaypointType.TOD OrElse Wpt.Type = FPWaypointType.TOC Then Return False
        If String.IsNullOrEmpty(Wpt.Identifier) Then Return False
        Return Wpt.Position IsNot Nothing AndAlso Not Wpt.Position.IsEmpty
    End Function

    ''' <summary>
    ''' Procedure (SID/STAR/approach) waypoints written to an exported plan: as route waypoints,
    ''' but no procedure leg ends without a fix (heading or altitude legs).
    ''' </summary>
    Private Function IsExportableProcedureWpt(ByVal Wpt As FPWpt) As Boolean
        If Not IsExportableRouteWpt(Wpt) Then Return False
        If Wpt.Identifier = "IF" OrElse Wpt.Identifier = "FinalApprFix" Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Copy of a route waypoint for export, identifier cleaned of spaces.
    ''' </summary>
    Private Function ToExportRouteWpt(ByVal Wpt As FPWpt) As FPWpt
        Dim w As New FPWpt(Wpt)
        If w.Identifier IsNot Nothing Then w.Identifier = w.Identifier.Trim.Replace(" ", "")
        Return w
    End Function

    ''' <summary>
    ''' Copy of a procedure waypoint for export; its via names the procedure.
    ''' </summary>
    Private Function ToExportProcedureWpt(ByVal Wpt As FPWpt) As FPWpt
        Dim w = ToExportRouteWpt(Wpt)
        If String.IsNullOrEmpty(w.Via) Then w.Via = DCT
        Return w
    End Function

    ''' <summary>
    ''' Predicate: the route waypoint where the SID ends (its last waypoint).
    ''' </summary>
    Private Function cSidEnrouteWpt(ByVal Wpt As FPWpt) As Boolean
        If Wpt Is Nothing OrElse ActiveSIDPlan Is Nothing OrElse ActiveSIDPlan.ActiveWaypoints.Count = 0 Then Return False
        Return Wpt.Identifier = ActiveSIDPlan.ActiveWaypoints.Last.Identifier
    End Function

#End Region

End Class
