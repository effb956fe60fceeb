' Lets the user choose an arrival procedure (runway, STAR and enroute transition) for the flight
' plan's destination airport, drawing the candidates on a GMap control. Setting FlightPln or
' Airport fills the runway list and picks a runway. SelectRWandInitializeSTARsDisplays then calls
' DisplayAllSTARs, which draws every STAR for that runway in its own colour on STARsOverlay.
' Choosing a STAR in cbSTARs or clicking the map narrows the view to SelectedSTARsOverlay, and
' choosing a transition draws the exact leg sequence and fills tableRoute with one ucWpt row per
' leg. nbSTARs records how far the user has drilled down, and the map click handler and the Back
' button branch on it. The buttons set DialogResult and hide the form rather than close it, so the
' caller reads SelectedSTARPlan and Airport.UserSelectedArrRwy after the dialog returns.
Imports GMap.NET
Imports GMap.NET.WindowsForms

Public Class frmSTARs
    Private pSTARPlan As STARPlan

    ' Layers of maps
    Private STARsOverlay As GMapOverlay = New GMapOverlay("routes") ' Those are the STARs without selected runway, may be multiple STARs for one selected runway
    Private SelectedSTARsOverlay As GMapOverlay = New GMapOverlay("selectedroutes")  ' the selected STARs by name with selected runway
    Private OtherMarkersOverlay As GMapOverlay = New GMapOverlay("markers") 'the airport marker

    Private bmUpArrowBitmap As Bitmap

    ''' <summary>
    ''' Rounded label anchors (2 decimals) for the name labels placed in the current overlay build.
    ''' pPosX holds latitudes and pPosY holds longitudes. Both lists are cleared at the start of
    ''' each list build, so overlap avoidance only applies among the labels of one build.
    ''' </summary>
    Private pPosX As New List(Of Double)
    Private pPosY As New List(Of Double)

    Private pSelSTARName As String
    Private pSelEnrouteTransitionName As String
    Private pSelRunwayName As String
    Private pDisplayedSTARsRWName As String
    ''' <summary>
    ''' The plan handed back to the caller. btnLoad_Click or btnSelectRecommendedSTAR_Click fills
    ''' it.
    ''' </summary>
    Private pSelectedSTARPlan As STARPlan

    ''' <summary>
    ''' True while the Airport setter rebuilds markers. GMap1_OnMarkerClick ignores clicks during
    ''' that window, so no half-built marker can be recorded.
    ''' </summary>
    Private settingSelectedSTARs As Boolean

    Private bRunwaySelected As Boolean
    Private nbRunways As Integer
    ''' <summary>
    ''' Drill-down state. DisplayPossibleSTARs sets it to the number of STARs drawn, DisplayAllSTARs
    ''' sets it to the combo entry count including the header, the STAR view sets it to 1, and the
    ''' transition view sets it to 0. MouseUp and Back branch on it.
    ''' </summary>
    Private nbSTARs As Integer

    ''' <summary>
    ''' Set by OnMarkerClick and consumed, then reset to Nothing, by GMap1_MouseUp. The click only
    ''' records the marker; the mouse-up performs the action.
    ''' </summary>
    Private myMarker As GMapMarker
    Private myColor As Color

    Public Result As DialogResult

    Private pSelTransitionName As String

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        bmUpArrowBitmap = My.Resources.UpArrow16Trans
    End Sub

    Public Property SelectedSTARName As String
        Get
            Return pSelSTARName
        End Get
        Set(value As String)
            pSelSTARName = value
        End Set
    End Property
    Public Property SelectedSTAREnrouteTransitionName As String
        Get
            Return pSelEnrouteTransitionName
        End Get
        Set(value As String)
            pSelEnrouteTransitionName = value
        End Set
    End Property
    Public Property SelectedSTARRunwayName As String
        Get
            Return pSelRunwayName
        End Get
        Set(value As String)
            pSelRunwayName = value
        End Set
    End Property
    ''' <summary>
    ''' BuildSTARsDisplay(RwyName, ...) returns without redrawing when this equals the requested
    ''' runway name.
    ''' </summary>
    Public Property DisplayedSTARsRWName As String
        Get
            Return pDisplayedSTARsRWName
        End Get
        Set(value As String)
            pDisplayedSTARsRWName = value
        End Set
    End Property
    Public Property SelectedSTARPlan As STARPlan
        Get
            Return pSelectedSTARPlan
        End Get
        Set(value As STARPlan)
            pSelectedSTARPlan = value
        End Set
    End Property

    Private Sub frmSTARs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GMapSetMapProvider(GMap1, gTopoMapSource)

        GMapAddOverlay(GMap1, SelectedSTARsOverlay)
        GMapAddOverlay(GMap1, STARsOverlay)
        GMapAddOverlay(GMap1, OtherMarkersOverlay)

        GMapSetDragButton(GMap1, MouseButtons.Left)
        GMap1.MinZoom = 6
        GMap1.MouseWheelZoomEnabled = True
        GMap1.MouseWheelZoomType = GMap.NET.MouseWheelZoomType.ViewCenter
        ' While the form is shown, flight-plan changes from elsewhere in the program are pushed
        ' into FlightPln through this handler.
        AddHandler gGPSFlightPlanChanged, AddressOf HandleGPSFlightPlanChanged

        ' Hides the form at the end of loading. Updates arriving while it is hidden are ignored by
        ' HandleGPSFlightPlanChanged.
        Visible = False
    End Sub

    Private Sub HandleGPSFlightPlanChanged(FlightPlan As FltPlan)
        ' A hidden form keeps its previous plan until FlightPln is assigned directly.
        If Visible Then
            Me.FlightPln = FlightPlan
        End If
    End Sub

    Private pFlightPlan As FltPlan

    Public Property FlightPln As FltPlan
        Get
            Return pFlightPlan
        End Get
        Set(value As FltPlan)
            pFlightPlan = value
            ' A missing plan or a plan without a destination empties every binding source and
            ' overlay. Otherwise the destination airport drives the rest of the setup through the
            ' Airport setter.
            If value Is Nothing OrElse value.DestinationAirport Is Nothing Then
                pArp = Nothing
                OtherMarkersOverlay.Clear()
                bsAirport.DataSource = Nothing
                bsRunways.DataSource = Nothing
                bsSTARs.DataSource = Nothing
                bsPossibleTransPts.DataSource = Nothing
                GMapClearAllOverlays(GMap1)
            Else
                Airport = value.DestinationAirport
            End If
        End Set
    End Property

    Private pArp As Airport
    Public Property Airport As Airport
        Get
            Return pArp
        End Get
        Set(value As Airport)
            ' The info panel is refreshed for every assignment, including Nothing.
            UcMapInfo1.InfoObject = value
            UcMapInfo1.UpdateInfoObject(False)

            If value Is Nothing Then
                pArp = Nothing
                OtherMarkersOverlay.Clear()
                bsAirport.DataSource = Nothing
                bsRunways.DataSource = Nothing
                bsSTARs.DataSource = Nothing
                bsPossibleTransPts.DataSource = Nothing

                GMapClearAllOverlays(GMap1)
            ElseIf value.ICAO_Code <> AirportICAO OrElse (Airport.ActiveArrivalRunway Is Nothing OrElse
               (SelectedSTARRunwayName <> Airport.ActiveArrivalRunway.Name)) Then

                settingSelectedSTARs = True
                OtherMarkersOverlay.Clear()
                ' pArp is assigned before Airport.Position is read, so from this point Airport
                ' refers to the new airport.
                pArp = value  ' update global

                Dim airportPosition As GeoPoint = Airport.Position
                ' display marker
                Dim marker = New GMapMarkerX(airportPosition.GMapPoint, My.Resources.AirportVFRMultiRWBlue, GMapGetZoom(GMap1), Airport.LongestRunway.Heading)
                ' Not hit-testable, so clicking the airport symbol never reaches OnMarkerClick.
                marker.IsHitTestVisible = False
                OtherMarkersOverlay.Markers.Add(marker)
                GMapUpdateMarkerLocalPosition(GMap1, marker)

                bsAirport.DataSource = value  ' force reload of runways
                GMapSetZoom(GMap1, 7)
                GMapSetPosition(GMap1, value.PositionLatLon)

                ' With no STARs, a text marker is placed 10 NM on the 180 radial from the airport
                ' position, so it sits below the airport symbol.
                If Airport.STARs Is Nothing OrElse value.STARs.Count = 0 Then
                    cbSTARs.Text = "No STARs present"
                    Dim textFont As New Font("Arial", 16, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Pixel)
                    Dim pos = Geo.GetLatLonOfRadialDistanceNM(value.Position, 180, 10)  ' place below ARP

                    Dim noSTARFoundMarker As New GMapMarkerText(pos.GMapPoint, "No STAR procedures found for " + value.ICAO_Code, textFont, Brushes.DarkBlue)
                    OtherMarkersOverlay.Markers.Add(noSTARFoundMarker)
                End If

                settingSelectedSTARs = False
            End If

            ' Runs for every non-null airport, including when the rebuild above was skipped.
            If Not Airport Is Nothing Then
                If Not gSim Is Nothing AndAlso gMatchSIMRwy Then
                    Dim rwy As String = gSim.GetSIMActiveRunwayName(Airport.ICAO_Code, True)
                End If
                ' With no active arrival runway yet, IFR arrival operations are set up first. The
                ' IFR arrival runway is then used, and GetArrivalRunway is the fallback when that
                ' yields Nothing.
                If Airport.ActiveArrivalRunway Is Nothing Then
                    Airport.SetUpIFRArrivalOperations(FlightPln, Nothing, False)
                    Airport.ActiveArrivalRunway = Airport.GetIFRArrivalRunway
                    If Airport.ActiveArrivalRunway Is Nothing Then Airport.ActiveArrivalRunway = Airport.GetArrivalRunway
                End If

                ' Builds distinct runway names sorted as strings, with a blank entry at index 0 so
                ' the combo can show no runway. For example, runways 27, 09 and 27 become "",
                ' "09", "27".
                Dim allRuwnays = (From rwy1 In Airport.Runways Select rwy1.Name).Distinct
                Dim sorRunways As List(Of String) = (From rs In allRuwnays Order By rs).ToList
                sorRunways.Insert(0, "")

                bsRunways.DataSource = sorRunways

                ' A previously chosen runway is kept only if it still appears in the list;
                ' otherwise the active arrival runway is used.
                If String.IsNullOrEmpty(SelectedSTARRunwayName) OrElse Not sorRunways.Contains(SelectedSTARRunwayName) Then
                    SelectedSTARRunwayName = Airport.ActiveArrivalRunway.Name
                End If

                If bsRunways.Count > 0 AndAlso String.IsNullOrEmpty(SelectedSTARRunwayName) = False Then
                    bsRunways.Position = 0
                    bsRunways.Position = bsRunways.IndexOf(SelectedSTARRunwayName)
                    ' When the target lands on index 0, the position is moved to 1 and back so
                    ' that a real position change occurs and bound controls refresh.
                    If bsRunways.Position = 0 Then
                        bsRunways.Position = 1
                        bsRunways.Position = 0
                    End If
                    ' Update global variables and display corresponding STARs
                    SelectedSTARRunwayName = bsRunways.Current
                    If Not String.IsNullOrEmpty(SelectedSTARRunwayName) Then
                        SelectRWandInitializeSTARsDisplays(SelectedSTARRunwayName)
                    End If

                    If Not Airport.RecommendedSTARPlan Is Nothing Then
                        lblRecommendedSTAR.Text = Airport.RecommendedSTARPlan.FullName
                    Else
                        lblRecommendedSTAR.Text = "No recommendation"
                    End If
                End If

            End If
        End Set
    End Property
    ''' <summary>
    ''' Draws every STAR of the list on Overlay. Colours are assigned in order from a 19-entry
    ''' palette that wraps around, so the 20th STAR (index 19) gets DarkOrange again. The colour is
    ''' stored in RouteColor, so the single-STAR and transition views reuse the same colour later.
    ''' </summary>
    Public Sub BuildSTARsDisplay(STARs As List(Of STAR), Overlay As GMapOverlay)
        Dim colors() As Color = {Color.DarkOrange, Color.Blue, Color.Crimson, Color.DarkSlateBlue, Color.Chocolate,
            Color.BlueViolet, Color.DarkGreen, Color.Firebrick, Color.MediumTurquoise, Color.Crimson, Color.DarkGoldenrod,
            Color.DarkRed, Color.DodgerBlue, Color.Red, Color.RosyBrown, Color.Sienna, Color.Violet, Color.Gold, Color.Tomato}
        Dim currentColorIndex As Integer = 0

        ' Clearing the label anchors here limits overlap avoidance to the labels of this build.
        Overlay.Clear()
        pPosX.Clear()
        pPosY.Clear()

        For Each proc In STARs
            proc.RouteColor = colors(currentColorIndex)
            BuildCommonRoutesAndEnrouteTransitionsFromSTARs(proc, Overlay, colors(currentColorIndex), True)

            currentColorIndex += 1
            If currentColorIndex > colors.Count - 1 Then
                currentColorIndex = 0
            End If
        Next
    End Sub
    ''' <summary>
    ''' Shows a given subset of STARs: those sharing a clicked waypoint, or those named in the combo
    ''' when Back is pressed. nbSTARs is the real STAR count here, which decides whether MouseUp
    ''' narrows further.
    ''' </summary>
    Public Sub DisplayPossibleSTARs(STARs As List(Of STAR))
        nbSTARs = STARs.Count
        Dim allSTARNames As List(Of String) = (From proc In STARs Select proc.Name).ToList
        If allSTARNames.Count > 0 Then
            allSTARNames.Insert(0, "Download STARs ...")
        Else
            allSTARNames.Add("No STARs available, go to www.navigraph.com to get yours")
        End If

        bsSTARs.Position = 0

        tableRoute.Controls.Clear()
        bsPossibleTransPts.DataSource = Nothing
        ' The full-set overlay replaces the selected one, and the view is zoomed to the overlay
        ' whose id is "routes", i.e. STARsOverlay.
        SelectedSTARsOverlay.IsVisibile = False
        BuildSTARsDisplay(STARs, STARsOverlay)
        STARsOverlay.IsVisibile = True

        GMapZoomAndCenterRoutes(GMap1, "routes")
    End Sub
    ''' <summary>
    ''' Runway-keyed variant. getSTARs(RwyName) returns STARs whose TransitionName is that runway or
    ''' "No Selection", the latter applying to every runway. Palette cycling works as in the list
    ''' overload.
    ''' </summary>
    Public Sub BuildSTARsDisplay(RwyName As String, Overlay As GMapOverlay)
        If DisplayedSTARsRWName = RwyName Then Return
        Dim STARs As List(Of STAR) = getSTARs(RwyName)
        Dim colors As Color() = {Color.DarkOrange, Color.Blue, Color.Crimson, Color.DarkSlateBlue, Color.Chocolate,
            Color.BlueViolet, Color.DarkGreen, Color.Firebrick, Color.MediumTurquoise, Color.Crimson, Color.DarkGoldenrod,
            Color.DarkRed, Color.DodgerBlue, Color.Red, Color.RosyBrown, Color.Sienna, Color.Violet, Color.Gold, Color.Tomato}
        Dim count As Integer = 0

        Overlay.Clear()
        pPosX.Clear()
        pPosY.Clear()
        For Each proc In STARs
            proc.RouteColor = colors(count)
            BuildCommonRoutesAndEnrouteTransitionsFromSTARs(proc, Overlay, colors(count), True)

            count += 1
            If count > colors.Count - 1 Then count = 0
        Next
    End Sub
    ''' <summary>
    ''' Binds the STAR names for the runway into cbSTARs with a header entry at index 0.
    ''' cbSTARs_SelectedIndexChanged treats that header as "show all STARs". With no names, the list
    ''' holds a single message entry instead.
    ''' </summary>
    Public Sub DisplayAllSTARs(RwyName As String)
        Dim allSTARNames As List(Of String) = GetSTARNamesList(RwyName)
        If allSTARNames.Count > 0 Then
            allSTARNames.Insert(0, "Download STARs ...")
        Else
            allSTARNames.Add("No STARs available, go to www.navigraph.com to get yours")
        End If

        ' Counts the header entry too. A runway with one real STAR therefore gives 2, which
        ' MouseUp treats as the multi-STAR case.
        nbSTARs = allSTARNames.Count
        ' mono's combo raises SelectedIndexChanged again for the new list, whose header entry would
        ' call this again without end; mIsUpdating lets cbSTARs_SelectedIndexChanged skip that.
        mIsUpdating = True
        bsSTARs.DataSource = allSTARNames
        bsSTARs.Position = 0
        mIsUpdating = False

        ' Clears the leg table and transition list so that no rows or transitions from an earlier
        ' selection remain.
        tableRoute.Controls.Clear()
        bsPossibleTransPts.DataSource = Nothing
        SelectedSTARsOverlay.IsVisibile = False
        BuildSTARsDisplay(RwyName, STARsOverlay)
        STARsOverlay.IsVisibile = True

        GMapZoomAndCenterRoutes(GMap1, "routes")
    End Sub
    ''' <summary>
    ''' Draws one STAR's common routes, enroute transitions and own legs, then places a name label
    ''' at the mean position of the runway, the first leg of each route and the STAR's first leg.
    ''' For example, latitudes 10, 11 and 12 give 11.00. Each route and the STAR must have at least
    ''' one TERP leg, because First throws on an empty sequence.
    ''' </summary>
    Private Sub BuildCommonRoutesAndEnrouteTransitionsFromSTARs(starCommonRoutesOrEnrouteT As STAR, myOverlay As GMapOverlay, routeColor As Color, Optional addArrows As Boolean = True)
        Dim routePts As New List(Of GMap.NET.PointLatLng)

        ' If the runway is not found, it is left out of the average rather than treated as a zero
        ' position.
        Dim RW = Airport.GetRunway(starCommonRoutesOrEnrouteT.RunwayName)
        If Not RW Is Nothing Then
            routePts.Add(RW.PositionLatLon)
        End If

        ' Common routes of the STAR
        For Each commonRoute In starCommonRoutesOrEnrouteT.CommonRoutes
            routePts.Add(commonRoute.TERP_Legs.First.PositionLatLon)
            ShowProcPathsForAProc(commonRoute, myOverlay, routeColor)
        Next

        ' Enroute transitions of the STAR
        For Each enrouteTransition In starCommonRoutesOrEnrouteT.EnrouteTransitions
            routePts.Add(enrouteTransition.TERP_Legs.First.PositionLatLon)
            ShowProcPathsForAProc(enrouteTransition, myOverlay, routeColor)
        Next

        ' The STAR itself
        ShowProcPathsForAProc(starCommonRoutesOrEnrouteT, myOverlay, routeColor)
        routePts.Add(starCommonRoutesOrEnrouteT.TERP_Legs.First.PositionLatLon)

        ' posX is a latitude and posY a longitude, both rounded to 2 decimals, so labels with
        ' nearly equal anchors compare equal in pPosX and pPosY.
        Dim posX = Math.Round((From lat In routePts Select lat.Lat).Sum / routePts.Count, 2)
        Dim posY = Math.Round((From lng In routePts Select lng.Lng).Sum / routePts.Count, 2)

        ' avoid superposition with existing rectangles
        If pPosX.Contains(posX) OrElse pPosY.Contains(posY) Then
            Dim gpos As GPoint
            Dim ypos As Integer

            gpos = GMapFromPtLatLonToLocalXY(GMap1, New PointLatLng(posX, posY))
            ypos = Me.Font.Height + 1
            Do While pPosX.Contains(posX)
                gpos.Y += ypos
                posX = Math.Round(GMapFromLocalXYToPtLatLng(GMap1, gpos.X, gpos.Y).Lat, 2)
            Loop
        End If

        pPosX.Add(posX)
        pPosY.Add(posY)
        ' Name the route
        Dim namingMarker As New GMapTextRectangle(New GMap.NET.PointLatLng(posX, posY), starCommonRoutesOrEnrouteT.Name,
                                                  New Font("Segoe UI", 10), Brushes.White, True, routeColor)

        namingMarker.IsHitTestVisible = True
        ' The STAR object in the tag is what lets GMap1_MouseUp recognise a click on a name label.
        namingMarker.Tag = starCommonRoutesOrEnrouteT  ' Star real name

        myOverlay.Markers.Add(namingMarker)

        ' add colored arrows to start
        If addArrows Then

            ' Enroute transitions and common routes are merged so that each gets one waypoint
            ' marker. Each marker's tag is a TERP_Leg, which makes MouseUp treat the click as a
            ' waypoint click. Transitions without a known, non-empty waypoint position get no
            ' marker.
            Dim allEnrouteTransitions As New List(Of STAR)(starCommonRoutesOrEnrouteT.EnrouteTransitions)
            ' copy common routes into enroute transitions for easier display
            If starCommonRoutesOrEnrouteT.CommonRoutes.Count > 0 Then
                allEnrouteTransitions.AddRange(starCommonRoutesOrEnrouteT.CommonRoutes)
            End If

            For Each enroute In allEnrouteTransitions
                If Not enroute.TransitionWaypoint Is Nothing AndAlso
                   Not enroute.TransitionWaypoint.Position Is Nothing AndAlso
                   Not enroute.TransitionWaypoint.Position.IsEmpty Then
                    Dim transMarker As New GMapMarkerX(enroute.TransitionWaypoint.PositionLatLon, My.Resources.VOR16Blue, GMapGetZoom(GMap1) * 4) With {.Text = enroute.TransitionWptName,
                                                                                                                                                           .Tag = enroute.FullSTARTERP_Legs.First,
                                                                                                                                                           .Brush = Brushes.DarkBlue}
                    myOverlay.Markers.Add(transMarker)
                End If
            Next

            ' add colored arrows to start
            Dim startPointMarker As New GMapMarkerX(starCommonRoutesOrEnrouteT.TERP_Legs.First.PositionLatLon, My.Resources.VOR16Blue, GMapGetZoom(GMap1) * 4) With {
                                                                                                                                                                        .Text = starCommonRoutesOrEnrouteT.TERP_Legs.First.Identifier,
                                                                                                                                                                        .Tag = starCommonRoutesOrEnrouteT.TERP_Legs.First,
                                                                                                                                                                        .Brush = Brushes.DarkBlue}
            myOverlay.Markers.Add(startPointMarker)  ' place it first so it can be hit
        End If
    End Sub

    ''' <summary>
    ''' Builds the concrete leg sequence for one transition: the legs of the enroute transition
    ''' whose waypoint identifier matches, then every common route, then the STAR's own legs.
    ''' Distinct drops repeated legs using TERP_Leg's equality. The sequence is drawn on
    ''' SelectedSTARsOverlay, and tableRoute gets one row per leg.
    ''' </summary>
    Private Sub BuildSTARsDisplay(star As STAR, SelectedtransitionName As String, routeColor As Color, Optional addArrows As Boolean = False, Optional addWaypointMarkers As Boolean = True)
        Dim enrouteTransition As STAR

        ' Clean previous selected Stars
        SelectedSTARsOverlay.Clear()
        tableRoute.Controls.Clear()

        Dim transPts As New List(Of TERP_Leg)

        ' Enroute transition starting at the selected transition waypoint
        enrouteTransition = (From pos In star.EnrouteTransitions
                             Where pos.TransitionWaypoint IsNot Nothing AndAlso pos.TransitionWaypoint.Identifier = SelectedtransitionName
                             Select pos).FirstOrDefault
        ' When no transition matches, for example with an unknown name, the sequence simply starts
        ' at the common routes.
        If Not enrouteTransition Is Nothing Then transPts.AddRange((From leg In enrouteTransition.TERP_Legs Select leg).ToArray)

        ' Add common routes
        For Each commonRoute In star.CommonRoutes
            transPts.AddRange((From leg In commonRoute.TERP_Legs Select leg).ToArray)
        Next

        ' Add the STAR legs
        transPts.AddRange(star.TERP_Legs.ToArray)
        ' remove duplicates
        transPts = transPts.Distinct.ToList

        ShowProcPathsForAProc(transPts, SelectedSTARsOverlay, star.RouteColor)

        Dim i As Integer = 0
        ' Legs whose identifier is a transition name of this STAR and runway get the VOR icon; all
        ' other legs get the up-arrow icon.
        Dim allwaypts = Me.Airport.STARTransitionNames(star.Name, SelectedSTARRunwayName)

        For Each leg As TERP_Leg In transPts
            Dim iconMarker As GMapMarkerX
            If allwaypts.Contains(leg.Identifier) Then  ' designate group for a given STAR transition
                iconMarker = New GMapMarkerX(leg.PositionLatLon, My.Resources.VOR16Blue, GMapGetZoom(GMap1) * 4)
            Else
                iconMarker = New GMapMarkerX(leg.PositionLatLon, My.Resources.UpArrow16Trans, GMapGetZoom(GMap1) * 4)
            End If

            iconMarker.Text = leg.Identifier
            iconMarker.Brush = Brushes.DarkBlue

            SelectedSTARsOverlay.Markers.Add(iconMarker)

            If addWaypointMarkers Then
                ' i mirrors the position of leg in transPts. The last leg has no successor, so it
                ' adds no row of its own.
                If i < transPts.Count - 1 AndAlso Not transPts(i).Position Is Nothing Then
                    ' A pair is skipped when both legs share an identifier or a position. For
                    ' example, A, B, B yields rows A and B only.
                    If transPts(i).Identifier <> transPts(i + 1).Identifier AndAlso
                        Not transPts(i).Position.Matches(transPts(i + 1).Position) Then  ' do not add duplicate fix or consecutive waypoints at a dme fix
                        Dim wp As ucWpt
                        ' The first row written is the starting fix, with zero track, altitude and
                        ' distance. Each later row describes the leg that leads to its fix.
                        If tableRoute.Controls.Count = 0 Then
                            wp = New ucWpt
                            wp.Identifier = transPts(i).Identifier
                            wp.Track = 0
                            wp.AltitudeConstraintString = 0
                            wp.TrackDistance = 0
                            tableRoute.Controls.Add(wp)
                        End If

                        wp = New ucWpt
                        wp.Identifier = transPts(i + 1).Identifier
                        ' Magnetic course between the two fixes, corrected with the airport's
                        ' magnetic variation. MagVar must have a value here.
                        wp.Track = Geo.GetMagneticCourseDegrees(transPts(i).Position, transPts(i + 1).Position, Airport.MagVar.Value)
                        wp.AltitudeConstraintString = transPts(i + 1).AltitudeConstraintString
                        ' The leg's default indexer, given the next fix's position, supplies the
                        ' value shown as the track distance.
                        wp.TrackDistance = transPts(i)(transPts(i + 1).Position)

                        tableRoute.Controls.Add(wp)
                    End If
                End If
            End If
            i += 1
        Next

    End Sub
    ''' <summary>
    ''' Draws a 4-pixel segment between each consecutive pair of legs that both have positions. A
    ''' leg without a position breaks the line on both sides: for A, B (no position), C, nothing is
    ''' drawn between A and C.
    ''' </summary>
    Private Sub ShowProcPathsForAProc(transPts As List(Of TERP_Leg), overlayRef As GMapOverlay, usedColor As Color)
        ' Show path
        For index As Integer = 0 To transPts.Count - 2
            If Not transPts(index).Position Is Nothing AndAlso Not transPts(index + 1).Position Is Nothing Then
                ShowProcLegRouteOnly(transPts(index), transPts(index + 1),
                                     overlayRef, usedColor, 4, GMap1)

            End If
        Next
    End Sub
    ''' <summary>
    ''' Uses the STAR's full leg list (FullSTARTERP_Legs) rather than only its own TERP legs.
    ''' </summary>
    Private Sub ShowProcPathsForAProc(proc As STAR, overlayRef As GMapOverlay, usedColor As Color)

        Dim transPts As List(Of TERP_Leg) = proc.FullSTARTERP_Legs.ToList
        ShowProcPathsForAProc(transPts, overlayRef, usedColor)
    End Sub

    ''' <summary>
    ''' Same row rules as BuildSTARsDisplay, applied to a pair of flight-plan waypoints. The first
    ''' pair written to an empty table also adds a row for the previous waypoint with zero track and
    ''' distance.
    ''' </summary>
    Private Sub ShowSegmentOnly(prevWaypoint As FPWpt, newWpt As FPWpt)
        ' only display segments constructed from previous and new transitions waypoints
        If Not prevWaypoint Is Nothing AndAlso Not newWpt Is Nothing Then

            Dim wp As New ucWpt

            If tableRoute.Controls.Count = 0 Then
                wp = New ucWpt
                wp.Identifier = prevWaypoint.Identifier
                wp.Track = 0
                wp.AltitudeConstraintString = 0
                wp.TrackDistance = 0
                tableRoute.Controls.Add(wp)
            End If

            wp = New ucWpt
            wp.Identifier = newWpt.Identifier
            wp.Track = Geo.GetMagneticCourseDegrees(prevWaypoint.Position, newWpt.Position, Airport.MagVar.Value)
            wp.AltitudeConstraintString = newWpt.AltitudeConstraintString
            wp.TrackDistance = prevWaypoint(newWpt.Position)

            tableRoute.Controls.Add(wp)

        End If
    End Sub

    ''' <summary>
    ''' Returns "" with no airport loaded, which is what the Airport setter compares against.
    ''' </summary>
    Public ReadOnly Property AirportICAO As String
        Get
            If Not Airport Is Nothing Then
                Return Airport.ICAO_Code
            Else
                Return ""
            End If
        End Get
    End Property


    ''' <summary>
    ''' Acts on the marker recorded by OnMarkerClick. A name label selects its STAR in cbSTARs. A
    ''' waypoint marker tagged with a STAR selects that STAR and its transition. A waypoint marker
    ''' tagged with a TERP_Leg either narrows the drawn STARs (several shown), selects the
    ''' transition (one STAR shown), or does nothing (transition view, nbSTARs = 0). Tag is an
    ''' Object, so Name, RouteColor and TransitionName are resolved by late binding at run time.
    ''' </summary>
    Private Sub GMap1_MouseUp(sender As Object, e As MouseEventArgs) Handles GMap1.MouseUp
        If Not myMarker Is Nothing AndAlso Not myMarker.Tag Is Nothing Then
            If TypeOf myMarker.Tag Is STAR Then
                If TypeOf myMarker Is GMapTextRectangle Then  ' named star routes
                    SelectedSTARsOverlay.Clear()
                    myColor = CType(myMarker.Tag.RouteColor, Color)
                    If cbSTARs.Items.Count > 1 Then
                        ' Moving off the header entry and through -1 makes sure
                        ' SelectedIndexChanged fires for the STAR, even when it is already the
                        ' selected item.
                        If cbSTARs.SelectedIndex = 0 Then 'To force navigation
                            cbSTARs.SelectedIndex = 1
                        End If
                    End If
                    cbSTARs.SelectedIndex = -1
                    cbSTARs.SelectedItem = myMarker.Tag.Name
                ElseIf TypeOf myMarker Is GMapMarkerX Then
                    SelectedSTARName = myMarker.Tag.Name
                    If bsSTARs.Count > 0 Then bsSTARs.Position = bsSTARs.IndexOf(SelectedSTARName)
                    SelectedSTAREnrouteTransitionName = myMarker.Tag.TransitionName
                    SelectedSTARsOverlay.Clear()

                    bsPossibleTransPts.Position = 0
                    bsPossibleTransPts.Position = bsPossibleTransPts.IndexOf(SelectedSTAREnrouteTransitionName)

                End If
                myMarker = Nothing
            ElseIf TypeOf myMarker Is GMapMarkerX AndAlso TypeOf myMarker.Tag Is TERP_Leg Then

                Dim transName = myMarker.Tag.Identifier

                If nbSTARs > 1 Then
                    Dim starNames As List(Of String) = GetSTARNamesList(SelectedSTARRunwayName)
                    Dim transitionName = myMarker.Tag.TransitionName
                    ' Keeps the STARs of the selected runway that either name the clicked
                    ' transition or start at it.
                    Dim modifSTARs = (From starPos In Me.Airport.STARs
                                      Where starNames.Contains(starPos.Name) AndAlso
                                          (starPos.TransitionName = transitionName OrElse starPos.FullSTARTERP_Legs.First.Identifier = transitionName)
                                      Select starPos).ToList

                    ' reset STAR selection to the STARs using this waypoint
                    Dim allSTARNames As List(Of String) = (From proc In modifSTARs Select proc.Name).ToList
                    If allSTARNames.Count > 0 Then
                        bsSTARs.DataSource = allSTARNames
                    End If
                    If bsSTARs.Count > 0 Then
                        bsSTARs.Position = 0
                    End If
                    SelectedSTARsOverlay.Clear()
                    DisplayPossibleSTARs(modifSTARs)
                ElseIf nbSTARs = 1 Then
                    ' Re-selecting the current index through -1 re-fires the STAR handler, which
                    ' redraws the STAR before the clicked transition is selected.
                    Dim currPos As Integer = cbSTARs.SelectedIndex
                    cbSTARs.SelectedIndex = -1
                    cbSTARs.SelectedIndex = currPos
                    cbPossibleTransPts.SelectedIndex = -1
                    cbPossibleTransPts.SelectedItem = transName
                End If
                myMarker = Nothing
            End If
        End If
    End Sub

    Private Sub GMap1_OnMarkerClick(item As GMapMarker, e As MouseEventArgs) Handles GMap1.OnMarkerClick
        ' Clicks arriving while the Airport setter rebuilds markers are dropped.
        If settingSelectedSTARs = False Then
            myMarker = item
        End If
    End Sub

    Private Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        ' "No Selection" is the combo's entry for the whole STAR. It is passed on as an empty
        ' transition name.
        If SelectedSTAREnrouteTransitionName = "No Selection" Then
            SelectedSTAREnrouteTransitionName = ""
        End If

        ' With no STAR or runway chosen, the result is No when the arrival runway is forced by
        ' configuration, and None otherwise.
        If String.IsNullOrEmpty(SelectedSTARName) OrElse String.IsNullOrEmpty(SelectedSTARRunwayName) Then
            If gForceArrRwy Then
                DialogResult = DialogResult.No
            Else
                DialogResult = DialogResult.None
            End If
        Else
            ' A plan that cannot be created leaves the result at None. Hide is still called on
            ' every path, so the form's state survives for the next showing.
            SelectedSTARPlan = Airport.CreateSTARPlan(SelectedSTARRunwayName, SelectedSTARName, SelectedSTAREnrouteTransitionName)

            If SelectedSTARPlan Is Nothing Then
                DialogResult = DialogResult.None

            Else
                DialogResult = DialogResult.OK
                ' The plan's own runway becomes the user-selected arrival runway, even when that
                ' runway differs from the combo.
                Me.Airport.UserSelectedArrRwy = Me.Airport.GetRunway(SelectedSTARPlan.RunwayName)

            End If
        End If
        Hide()
    End Sub

    ''' <summary>
    ''' Accepts only a runway, without a STAR, and reports it as Yes.
    ''' </summary>
    Private Sub btnSetRwy_Click(sender As Object, e As EventArgs) Handles btnSetRwy.Click
        Dim temp As Object = cbRunways.SelectedItem
        ' SelectedItem is an Object, so the empty check and GetRunway rely on its run-time
        ' conversion to a string.
        If Not String.IsNullOrEmpty(temp) Then
            Me.Airport.UserSelectedArrRwy = Me.Airport.GetRunway(temp)
            DialogResult = DialogResult.Yes
            Hide()
        End If

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Hide()
    End Sub

    Private Sub btnUnload_Click(sender As Object, e As EventArgs) Handles btnUnload.Click
        ' Reports No, the same result btnLoad_Click gives when names are missing under a forced
        ' runway.
        DialogResult = DialogResult.No
        Hide()
    End Sub

    ''' <summary>
    ''' The runway display is rebuilt before the combos are positioned, so bsSTARs already holds
    ''' that runway's names when IndexOf searches it.
    ''' </summary>
    Private Sub btnSelectRecommendedSTAR_Click(sender As Object, e As EventArgs) Handles btnSelectRecommendedSTAR.Click
        If Not Airport.RecommendedSTARPlan Is Nothing Then
            SelectedSTARPlan = Airport.RecommendedSTARPlan
            SelectedSTARName = SelectedSTARPlan.Name

            SelectedSTARRunwayName = SelectedSTARPlan.RunwayName
            SelectRWandInitializeSTARsDisplays(SelectedSTARRunwayName)

            SelectedSTAREnrouteTransitionName = SelectedSTARPlan.EnrouteTransitionName

            bsRunways.Position = bsRunways.IndexOf(SelectedSTARRunwayName)
            bsSTARs.Position = bsSTARs.IndexOf(SelectedSTARName)
            bsPossibleTransPts.Position = bsPossibleTransPts.IndexOf(SelectedSTAREnrouteTransitionName)
        End If
    End Sub

    ''' <summary>
    ''' Matches the STAR name and either the runway or "No Selection". Callers take FirstOrDefault,
    ''' so with several matches the first one in Airport.STARs order wins.
    ''' </summary>
    Private Function getSTARs(seekRunwayName As String, seekSTARName As String) As List(Of STAR)
        Dim modifSTARs = (From starPos In Me.Airport.STARs Where starPos.Name = seekSTARName AndAlso
                                                 (starPos.TransitionName = seekRunwayName OrElse starPos.TransitionName = "No Selection")
                          Select starPos).ToList
        Return modifSTARs
    End Function
    Private Function getSTARs(seekRunwayName As String) As List(Of STAR)
        Dim modifSTARs = (From starPos In Me.Airport.STARs Where starPos.TransitionName = seekRunwayName OrElse starPos.TransitionName = "No Selection"
                          Select starPos).ToList

        Return modifSTARs
    End Function
    Private Function GetSTARNamesList(seekRunwayName As String) As List(Of String)
        Return Me.Airport.STARNames(seekRunwayName)
    End Function

    Private Function GetTransitionNamesList(seekTransitionName As String, seekRunwayName As String) As List(Of String)
        Return Me.Airport.STARTransitionNames(seekTransitionName, seekRunwayName)
    End Function
    ''' <summary>
    ''' Distinct names of STARs whose own transition waypoint has the given identifier. STARs
    ''' without a transition waypoint are skipped.
    ''' </summary>
    Private Function GetSTARNamesForTransition(seekTransitionWaypoint As String) As List(Of String)

        Dim starNames = (From starPos In Me.Airport.STARs Where starPos.TransitionWaypoint IsNot Nothing AndAlso starPos.TransitionWaypoint.Identifier = seekTransitionWaypoint Select starPos.Name).Distinct.ToList
        Return starNames
    End Function

    ''' <summary>
    ''' An empty runway name leaves everything unchanged. Otherwise the arrival runway is forced on
    ''' the airport only when gForceArrRwy is set, and cleared when it is not.
    ''' </summary>
    Private Sub SelectRWandInitializeSTARsDisplays(RwyName As String)
        If Not String.IsNullOrEmpty(RwyName) Then
            SelectedSTARRunwayName = RwyName

            ' only force the arrival runway if set in configuration
            If gForceArrRwy Then
                Airport.UserSelectedArrRwy = Airport.GetRunway(RwyName)
            Else
                Airport.UserSelectedArrRwy = Nothing
            End If
            DisplayAllSTARs(RwyName)
            GMapZoomAndCenterRoutes(GMap1, "routes")
        End If
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted fires only for user changes, so the programmatic position changes
    ''' made in the Airport setter do not re-enter here.
    ''' </summary>
    Private Sub cbRunways_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbRunways.SelectionChangeCommitted
        SelectedSTARRunwayName = cbRunways.SelectedItem

        Me.Cursor = Cursors.WaitCursor
        SelectRWandInitializeSTARsDisplays(SelectedSTARRunwayName)
        Me.Cursor = Cursors.Default
    End Sub

    Private mIsUpdating As Boolean
    ''' <summary>
    ''' The header entry redraws all STARs for the runway. Any other entry loads its transition
    ''' names, adding "No Selection" in front when there is more than one. For example, {ABC, DEF}
    ''' becomes No Selection, ABC, DEF, and index 0 shows the whole STAR. A single ABC is bound
    ''' alone, so index 0 draws the ABC sequence directly.
    ''' </summary>
    Private Sub cbSTARs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbSTARs.SelectedIndexChanged
        If mIsUpdating Then Exit Sub
        If cbSTARs.SelectedItem IsNot Nothing Then
            If cbSTARs.SelectedItem <> "Download STARs ..." Then
                SelectedSTARName = cbSTARs.SelectedItem

                Dim transNames As List(Of String) = GetTransitionNamesList(SelectedSTARName, SelectedSTARRunwayName)
                If transNames.Count > 1 Then transNames.Insert(0, "No Selection")
                bsPossibleTransPts.DataSource = transNames
                bsPossibleTransPts.Position = 0

                Dim imposedSTAR As STAR = getSTARs(SelectedSTARRunwayName, SelectedSTARName).FirstOrDefault

                ' display the selected transition to the airport first
                SelectedSTARsOverlay.Clear()
                tableRoute.Controls.Clear()

                If Not imposedSTAR Is Nothing Then
                    nbSTARs = 1
                    STARsOverlay.IsVisibile = False
                    BuildCommonRoutesAndEnrouteTransitionsFromSTARs(imposedSTAR, SelectedSTARsOverlay, imposedSTAR.RouteColor, True)

                    SelectedSTARsOverlay.IsVisibile = True
                    GMapZoomAndCenterRoutes(GMap1, "selectedroutes")

                    If cbPossibleTransPts.Items.Count > 0 Then
                        ' Going through -1 makes sure the transition handler fires even if index 0
                        ' was already selected.
                        cbPossibleTransPts.SelectedIndex = -1
                        cbPossibleTransPts.SelectedIndex = 0
                    End If
                End If
            Else
                tableRoute.Controls.Clear()
                bsPossibleTransPts.DataSource = Nothing

                DisplayAllSTARs(SelectedSTARRunwayName)

                GMapZoomAndCenterRoutes(GMap1, "routes")
            End If
        End If
    End Sub

    ''' <summary>
    ''' "No Selection" redraws the whole STAR and sets nbSTARs to 1. A named transition draws its
    ''' concrete leg sequence and sets nbSTARs to 0.
    ''' </summary>
    Private Sub cbPossibleTransPts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPossibleTransPts.SelectedIndexChanged
        If Not String.IsNullOrEmpty(SelectedSTARName) Then
            If cbPossibleTransPts.SelectedIndex > -1 Then
                SelectedSTAREnrouteTransitionName = cbPossibleTransPts.SelectedItem
                If Not String.IsNullOrEmpty(SelectedSTAREnrouteTransitionName) Then

                    Dim imposedSTAR As STAR = getSTARs(SelectedSTARRunwayName, SelectedSTARName).FirstOrDefault

                    If imposedSTAR IsNot Nothing Then
                        ' if "No Selection" is selected, display the whole STAR
                        If SelectedSTAREnrouteTransitionName <> "No Selection" Then
                            STARsOverlay.IsVisibile = False
                            BuildSTARsDisplay(imposedSTAR, SelectedSTAREnrouteTransitionName, imposedSTAR.RouteColor, True, True)  ' Display the sequence
                            SelectedSTARsOverlay.IsVisibile = True
                            GMapZoomAndCenterRoutes(GMap1, "selectedroutes")

                            nbSTARs = 0  ' We work on one transition and do not propose new

                        Else
                            nbSTARs = 1
                            SelectedSTARsOverlay.Clear()
                            tableRoute.Controls.Clear()
                            STARsOverlay.IsVisibile = False
                            BuildCommonRoutesAndEnrouteTransitionsFromSTARs(imposedSTAR, SelectedSTARsOverlay, imposedSTAR.RouteColor, True)

                            SelectedSTARsOverlay.IsVisibile = True
                            GMapZoomAndCenterRoutes(GMap1, "selectedroutes")

                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Steps back one level. From one STAR, with several combo entries, it redraws the STARs named
    ''' in the combo (the header entry matches no STAR). From a transition, it re-fires the current
    ''' STAR. Otherwise it rebuilds the runway view. Afterwards it resets the transition position,
    ''' or else moves the STAR position through -1 to 0 so bound handlers fire.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Me.Cursor = Cursors.WaitCursor
        If nbSTARs = 1 AndAlso bsSTARs.Count > 1 Then
            Dim allSTARNames As List(Of STAR) = (From proc In Airport.STARs Where bsSTARs.Contains(proc.Name) Select proc).Distinct.ToList

            If allSTARNames IsNot Nothing Then
                SelectedSTARsOverlay.Clear()
                tableRoute.Controls.Clear()

                STARsOverlay.IsVisibile = False
                DisplayPossibleSTARs(allSTARNames)

                SelectedSTARsOverlay.IsVisibile = True
            End If
        ElseIf nbSTARs = 0 AndAlso bsSTARs.Count > 0 Then
            Dim currPos = cbSTARs.SelectedIndex
            cbSTARs.SelectedIndex = -1
            cbSTARs.SelectedIndex = currPos
        Else
            SelectedSTARRunwayName = cbRunways.SelectedItem
            SelectRWandInitializeSTARsDisplays(SelectedSTARRunwayName)
        End If

        If bsPossibleTransPts.Position > 0 Then
            bsPossibleTransPts.Position = 0
        Else
            bsSTARs.Position = -1
            bsSTARs.Position = 0
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Persists the setting under "ForceArrivalRunway" and only acts when an airport is loaded.
    ''' Turning it on reapplies the user-selected runway if there is one, or else takes the combo's
    ''' runway. Turning it off clears the user-selected runway.
    ''' </summary>
    Private Sub chkForceArrRwy_CheckedChanged(sender As Object, e As EventArgs) Handles chkForceArrRwy.CheckedChanged
        If Not Airport Is Nothing Then
            gForceArrRwy = chkForceArrRwy.Checked
            gAppDataMgr.SetBooleanValue("ForceArrivalRunway", gForceArrRwy, True)
            If gForceArrRwy AndAlso Not Airport.UserSelectedArrRwy Is Nothing Then
                SelectRWandInitializeSTARsDisplays(Airport.UserSelectedArrRwy.Name)
            ElseIf gForceArrRwy AndAlso Not cbRunways.SelectedItem Is Nothing Then
                Airport.UserSelectedArrRwy = Airport.GetRunway(cbRunways.SelectedItem)
            Else
                Airport.UserSelectedArrRwy = Nothing
            End If
        End If
    End Sub

    Private Sub frmSTARs_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Visible Then
            ' Syncs the checkbox with the global setting each time the form is shown. If the value
            ' differs, this raises CheckedChanged, which writes the setting back.
            chkForceArrRwy.Checked = gForceArrRwy
        End If
    End Sub
End Class
