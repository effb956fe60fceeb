' Lets the user pick a departure runway, a SID and an enroute transition for a flight plan's
' departure airport, and draws them on GMap1 using three overlays. Setting FlightPln or Airport
' fills the runway list and calls UpdateDatasources, which goes through DisplayAllSIDs and
' BuildSIDsDisplay to draw every SID of that runway with rotating colours and clickable name
' labels. Choosing a SID, in cbSIDs or by clicking its label, fills the transition-point list and
' draws that SID alone; choosing a transition point draws one path and fills tableRoute with leg
' rows. The form is hidden rather than closed and reports back through DialogResult, the Selected*
' properties and Airport.UserSelectedDepRwy. The flags IsUpdating and IsMarkerClick stop handlers
' from reacting while the form refills its own lists and markers.
Option Strict Off
Option Explicit On
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.MapProviders

Public Class frmSIDs

    ' Map Overlays
    Dim GMapSIDsRouteOverlay As New GMapOverlay("SIDsRouteOverlay")
    ''' <summary>
    ''' Holds a single SID or a single path ending at a transition point; it is hidden, not cleared,
    ''' when the full SID view is shown.
    ''' </summary>
    Dim GMapSIDsTransRouteOverlay As New GMapOverlay("SIDsTransRouteOverlay")
    ''' <summary>
    ''' Holds the airport icon and the "no SIDs" text; it is added to the map last in Load, after
    ''' the transition and route overlays.
    ''' </summary>
    Dim GMapSIDsMarkersOverlay As New GMapOverlay("SIDsMarkersOverlay")

    Dim UpArrowImage As Bitmap
    Dim ActiveSIDPlan As SIDPlan
    ''' <summary>
    ''' True only while DisplayAllSIDs rebinds bsSIDs; cbSIDs_SelectedIndexChanged exits at once
    ''' while it is set.
    ''' </summary>
    Dim IsUpdating As Boolean
    Dim SelectedRouteIndex As Integer
    Dim LastRouteName As String

    Public Sub New()
        InitializeComponent()
        UpArrowImage = My.Resources.UpArrow16Trans
    End Sub

    ''' <summary>
    ''' These Selected* values are the form's output, read by the caller after the form hides;
    ''' btnLoad passes the runway, SID and transition names to Airport.CreateSIDPlan.
    ''' </summary>
    Public Property SelectedSIDName As String
    ''' <summary>
    ''' Runway whose SIDs are currently drawn on the route overlay, compared in BuildSIDsDisplay to
    ''' avoid a redraw.
    ''' </summary>
    Public Property DisplayedSIDsRWName As String
    Public Property SelectedSIDEnrouteTransitionName As String
    Public Property SelectedSIDRunwayName As String
    Public Property SelectedSIDPlan As SIDPlan

    ''' <summary>
    ''' Must be assigned before UIAction or UIBindingSourceAction is called; Send runs the delegate
    ''' on the UI thread and blocks the caller until it returns.
    ''' </summary>
    Public Property SynchContext As WindowsFormsSynchronizationContext

    ''' <summary>
    ''' Runs Action on the given binding source through a synchronous Send; the state argument is
    ''' unused and passed as Nothing.
    ''' </summary>
    Public Sub UIBindingSourceAction(Of T As BindingSource)(control As T, Action As Action(Of BindingSource))
        SynchContext.Send(Sub(state As Object)
                              Action(control)
                          End Sub, Nothing)
    End Sub

    ''' <summary>
    ''' Same as UIBindingSourceAction, but for any Control.
    ''' </summary>
    Public Sub UIAction(Of T As Control)(control As T, Action As Action(Of Control))
        SynchContext.Send(Sub(state As Object)
                              Action(control)
                          End Sub, Nothing)
    End Sub

    ''' <summary>
    ''' Sets up the map once: provider, the three overlays, left-button drag, a minimum zoom of 6
    ''' and wheel zoom around the view centre. It then subscribes to flight plan changes and hides
    ''' the form, so it is shown later on demand.
    ''' </summary>
    Private Sub frmMapDEPRoutesDisplay_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Map 
        GMapSetMapProvider(GMap1, gTopoMapSource)
        GMapAddOverlay(GMap1, GMapSIDsTransRouteOverlay)
        GMapAddOverlay(GMap1, GMapSIDsRouteOverlay)
        GMapAddOverlay(GMap1, GMapSIDsMarkersOverlay)
        GMapSetDragButton(GMap1, MouseButtons.Left)
        GMap1.MinZoom = 6

        GMap1.MouseWheelZoomEnabled = True
        GMap1.MouseWheelZoomType = MouseWheelZoomType.ViewCenter
        AddHandler gGPSFlightPlanChanged, AddressOf GPSFlightPlanChanged

        ' Hide window
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Plans arriving while the form is hidden are dropped, so a hidden form keeps its previous
    ''' plan until FlightPln is set directly.
    ''' </summary>
    Private Sub GPSFlightPlanChanged(FltPln As FltPlan)

        If Me.Visible Then FlightPln = FltPln

    End Sub

    ' The Flight Plan
    Private mFlightPln As FltPlan
    Public Property FlightPln As FltPlan
        Get
            Return mFlightPln
        End Get
        Set(ByVal value As FltPlan)

            ' The plan is stored even when it has no departure airport; in that case every list,
            ' marker and overlay is emptied, and otherwise the Airport setter does all the
            ' loading.
            mFlightPln = value
            ' validate
            If value Is Nothing OrElse value.DepartureAirport Is Nothing Then
                ' Writing mAirport directly bypasses the Airport setter, so UcMapInfo1 keeps
                ' whatever info object it last showed.
                mAirport = Nothing
                GMapSIDsMarkersOverlay.Clear()

                bsAirport.DataSource = Nothing
                bsRunways.DataSource = Nothing
                bsSIDs.DataSource = Nothing
                bsPossibleTransPts.DataSource = Nothing

                GMapClearAllOverlays(GMap1)
            Else
                ' read and set Departure Airport
                Me.Airport = value.DepartureAirport
            End If

        End Set
    End Property

    ' Flight Plan Airports
    Dim mAirport As Airport
    ''' <summary>
    ''' Main loader. It always refreshes the info panel. It rebuilds the map view only for a new
    ''' airport or when no runway is chosen yet. Then, for any non-null airport, it recomputes the
    ''' departure runway, the runway list and the drawn SIDs.
    ''' </summary>
    Public Property Airport() As Airport
        Get
            Return mAirport
        End Get
        Set(ByVal value As Airport)

            UcMapInfo1.InfoObject = value
            UcMapInfo1.UpdateInfoObject(False)

            If value Is Nothing Then
                mAirport = Nothing
                GMapSIDsMarkersOverlay.Clear()

                bsAirport.DataSource = Nothing
                bsRunways.DataSource = Nothing
                bsSIDs.DataSource = Nothing
                bsPossibleTransPts.DataSource = Nothing

                GMapClearAllOverlays(GMap1)
            Else

                ' AirportICAO still reads the previous mAirport here. Setting the same airport
                ' again while SelectedSIDRunwayName is, say, "09" skips the icon and centring
                ' block, but still runs the runway section below.
                If value.ICAO_Code <> AirportICAO OrElse String.IsNullOrEmpty(SelectedSIDRunwayName) Then

                    ' Makes GMap1_Marker_Click ignore marker clicks raised while markers are
                    ' rebuilt; it is reset to False at the end of the setter.
                    IsMarkerClick = True

                    mAirport = value
                    GMapSIDsMarkersOverlay.Clear()
                    GMapSIDsRouteOverlay.Clear()

                    ' Center Airport On Map
                    ' -----------------------------------------------------
                    Dim RunwayLocation As New GMapMarkerX(Airport.Position.GMapPoint,
                                                      My.Resources.AirportVFRMultiRWBlue, GMapGetZoom(GMap1), Me.Airport.LongestRunway.Heading)
                    ' The airport icon is rotated to the longest runway's heading and kept out of
                    ' hit testing, so clicking it never selects anything.
                    RunwayLocation.IsHitTestVisible = False
                    GMapAddMarkerToOverlay(GMap1, GMapSIDsMarkersOverlay, RunwayLocation)
                    GMapUpdateMarkerLocalPosition(GMap1, RunwayLocation)

                    bsAirport.DataSource = value

                    ' Zoom 7 centred on the airport is only the first view; UpdateDatasources
                    ' later zooms to fit the drawn routes.
                    GMapSetZoom(GMap1, 7)
                    GMapSetPosition(GMap1, value.PositionLatLon)


                    ' Update Info
                    ' -----------------------------------------------------
                    If Airport.SIDs Is Nothing OrElse value.SIDs.Count = 0 Then
                        cbSIDs.Text = "--.--"
                        Dim newfont As New System.Drawing.Font("Times", 16, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Pixel)
                        Dim DistLatLonToDisplay As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(value.Position, 180, 10)
                        Dim marker As New GMapMarkerText(DistLatLonToDisplay.GMapPoint, "There Is no [SIDs] recorded for the : " & value.ICAO_Code, newfont, Brushes.DarkBlue)
                        GMapSIDsMarkersOverlay.Markers.Add(marker)
                    End If

                End If

            End If

            ' Runs even when the block above was skipped, so the runway list and SID drawing are
            ' refreshed on every assignment.
            If Airport IsNot Nothing Then

                IsMarkerClick = True
                Cursor = Cursors.WaitCursor

                ' set current Airport DepRwy
                Airport.SetUpIFRDepartureOperations(FlightPln, "", False)
                ' The departure runway is chosen in fallback order: whatever
                ' SetUpIFRDepartureOperations set, then GetIFRDepartureRunway, then
                ' GetDepartureRunway.
                If Airport.ActiveDepartureRunway Is Nothing Then
                    Airport.ActiveDepartureRunway = Airport.GetIFRDepartureRunway
                    If Airport.ActiveDepartureRunway Is Nothing Then
                        Airport.ActiveDepartureRunway = Airport.GetDepartureRunway
                    End If
                End If

                ' Runway names are deduplicated and sorted, and a blank entry is put at index 0.
                ' For example, runways "27", "09", "27" give {"", "09", "27"}, so the list always
                ' holds at least one item.
                Dim RwyLst As List(Of String) = (From Item In Airport.Runways Select Item.Name).Distinct.OrderBy(Function(X) X).ToList
                RwyLst.Insert(0, "")
                bsRunways.DataSource = RwyLst

                ' After this test, SelectedSIDRunwayName always equals ActiveDepartureRunway.Name:
                ' the name is overwritten whenever they differ, and otherwise it already matches.
                If Airport.ActiveDepartureRunway.Name <> SelectedSIDRunwayName OrElse String.IsNullOrEmpty(SelectedSIDRunwayName) OrElse Not RwyLst.Contains(SelectedSIDRunwayName) Then
                    SelectedSIDRunwayName = Airport.ActiveDepartureRunway.Name
                End If

                ' Always true because of the blank entry inserted above.
                If bsRunways.Count > 0 Then ' if a Runway is selected

                    If Not String.IsNullOrEmpty(SelectedSIDRunwayName) Then

                        ' Going through position 0 first makes the binding source report a change
                        ' even when the target index equals the current one, so the runway combo
                        ' refreshes.
                        bsRunways.Position = 0
                        bsRunways.Position = bsRunways.IndexOf(SelectedSIDRunwayName)    ' Display SIDs for this runway
                        ' When the target is the blank entry at 0, stepping to 1 and back forces
                        ' the change notification that a plain assignment would not raise.
                        If bsRunways.Position = 0 Then
                            ' force update (first load)
                            bsRunways.Position = 1
                            bsRunways.Position = 0
                        End If
                        ' Reads back the bound item so the name matches the list exactly; a blank
                        ' result skips UpdateDatasources and leaves the map without SIDs.
                        SelectedSIDRunwayName = bsRunways.Current
                        If Not String.IsNullOrEmpty(SelectedSIDRunwayName) Then
                            UpdateDatasources(SelectedSIDRunwayName)
                        End If

                        ' The label is only written when a recommended plan exists, so otherwise
                        ' it keeps its previous text.
                        If Airport.RecommendedSIDPlan IsNot Nothing Then
                            lblRecommendedSID.Text = Airport.RecommendedSIDPlan.FullName
                        End If

                    End If

                End If

            End If

            Me.Cursor = Cursors.Default

            ' Cursor and IsMarkerClick are reset on both the null and non-null airport paths.
            IsMarkerClick = False

        End Set
    End Property


    ' Flight Plan SIDs : SIDs & Enroute Transitions
    Public Sub BuildSIDsDisplay(ByVal RwyName As String, ByVal Overlay As GMapOverlay)

        ' if DEP_RW has not changed then exit
        If DisplayedSIDsRWName <> RwyName OrElse Overlay.Routes.Count = 0 Then

            ' set curr DEP_RW in use
            DisplayedSIDsRWName = RwyName

            ' Get all SIDs Transitions for this Runway
            Dim DisplayedSIDsList As List(Of SID) = GetSIDsPerRunway(RwyName)

            ' Reached only when the runway differs from DisplayedSIDsRWName or the overlay has no
            ' routes. Colours are handed out in list order and wrap around: the list has 19
            ' entries, so the 20th SID gets DarkOrange again. Each SID keeps its colour in
            ' RouteColor, so single-SID views and label clicks reuse it.
            Dim ColorList As Color() = {Color.DarkOrange,
                                        Color.Blue,
                                        Color.Crimson,
                                        Color.DarkSlateBlue,
                                        Color.Chocolate,
                                        Color.BlueViolet,
                                        Color.DarkGreen,
                                        Color.Firebrick,
                                        Color.MediumTurquoise,
                                        Color.Crimson,
                                        Color.DarkGoldenrod,
                                        Color.DarkRed,
                                        Color.DodgerBlue,
                                        Color.Red,
                                        Color.RosyBrown,
                                        Color.Sienna,
                                        Color.Violet,
                                        Color.Gold,
                                        Color.Tomato}

            Dim ColorIdx As Integer = 0

            ' draw all routes on screen
            Overlay.Clear()

            ' Label-collision lists start empty for each full redraw; DisplaySIDRoute appends to
            ' them, and single-SID draws from the combo handlers add to them without clearing.
            DispToMapLatPositionLst.Clear()
            DispToMapLonPositionLst.Clear()
            For Each sid As SID In DisplayedSIDsList
                sid.RouteColor = ColorList(ColorIdx)
                DisplaySIDRoute(sid, Overlay, ColorList(ColorIdx), True)
                ColorIdx += 1
                ' Wraps the index back to the first colour after the last one.
                If ColorIdx > ColorList.Count - 1 Then ColorIdx = 0
            Next

        End If

    End Sub


    ''' <summary>
    ''' Rebinds the SID combo with the distinct SID names for the runway plus a placeholder at index
    ''' 0. It clears the transition list and the leg table, hides the transition overlay and draws
    ''' all SIDs on the route overlay.
    ''' </summary>
    Public Sub DisplayAllSIDs(ByVal RwyName As String)

        Dim AllSIDTrans As List(Of String) = Me.GetSIDTransitionsPerRunway(RwyName)

        ' This placeholder text must match the literal tested in cbSIDs_SelectedIndexChanged,
        ' which treats it as "show all SIDs".
        AllSIDTrans.Insert(0, "None, Continue to SIDs Selection ... ")
        ' mono's combo raises SelectedIndexChanged again for the new list, whose placeholder would
        ' call this again without end; IsUpdating lets cbSIDs_SelectedIndexChanged skip that.
        IsUpdating = True
        bsSIDs.DataSource = AllSIDTrans
        bsSIDs.Position = 0
        IsUpdating = False
        tableRoute.Controls.Clear()
        bsPossibleTransPts.DataSource = Nothing

        ' The transition overlay is only hidden, so its routes remain until the next Clear.
        GMapSIDsTransRouteOverlay.IsVisibile = False
        BuildSIDsDisplay(RwyName, GMapSIDsRouteOverlay)
        GMapSIDsRouteOverlay.IsVisibile = True

    End Sub

    ''' <summary>
    ''' Latitudes and longitudes, rounded to 2 decimals, of labels already placed since the last
    ''' full redraw, used to avoid drawing one label on top of another.
    ''' </summary>
    Dim DispToMapLatPositionLst As New List(Of Double)
    Dim DispToMapLonPositionLst As New List(Of Double)
    ''' <summary>
    ''' Draws the legs of every runway, common and enroute transition of a SID. It places a
    ''' clickable name label at the mean of the runway position and each transition's last leg. When
    ''' DispTransMarker is set, it also adds a marker at each transition waypoint.
    ''' </summary>
    Private Sub DisplaySIDRoute(ByVal SIDToDisplay As SID, ByVal Overlay As GMapOverlay,
                                ByVal SIDColor As Color, ByVal DispTransMarker As Boolean)

        ' collect points to calculate barycenter
        Dim LatLonLst As New List(Of PointLatLng)
        ' If the runway is not found, only transition end points are averaged; if nothing at all
        ' is collected, Sum/Count is 0/0 and the coordinates become NaN.
        Dim RunwayEndPosition As Runway = Airport.GetRunway(SIDToDisplay.RunwayName)
        If RunwayEndPosition IsNot Nothing Then LatLonLst.Add(RunwayEndPosition.PositionLatLon)
        ' Last requires each transition to have at least one leg; an empty TERP_Legs list throws
        ' here.
        For Each sidTrs In SIDToDisplay.RunwayTransitions
            ' Get last TERP_Leg/position to display custom text
            LatLonLst.Add(sidTrs.TERP_Legs.Last.PositionLatLon)
            ' Create route path for identification and display
            DisplaySIDRoute(sidTrs, Overlay, SIDColor)
        Next
        For Each sidTrs In SIDToDisplay.CommonRoutes
            ' Get last TERP_Leg/position to display custom text
            LatLonLst.Add(sidTrs.TERP_Legs.Last.PositionLatLon)
            ' Create route path for identification and display
            DisplaySIDRoute(sidTrs, Overlay, SIDColor)
        Next
        For Each sidTrs In SIDToDisplay.EnrouteTransitions
            ' Get last TERP_Leg/position to display custom text
            LatLonLst.Add(sidTrs.TERP_Legs.Last.PositionLatLon)
            ' Create route path for identification and display
            DisplaySIDRoute(sidTrs, Overlay, SIDColor)
        Next

        ' Get Barycenter
        Dim Latitude As Double = Math.Round(LatLonLst.Sum(Function(X) X.Lat) / LatLonLst.Count, 2)
        ' Rounded to 0.01 degree; for example, ends at latitude 43.612 and 43.628 average to
        ' 43.62.
        Dim Longitude As Double = Math.Round(LatLonLst.Sum(Function(X) X.Lng) / LatLonLst.Count, 2)

        ' check for text display over text
        If DispToMapLatPositionLst.Contains(Latitude) OrElse
            DispToMapLonPositionLst.Contains(Longitude) Then
            ' We have to move it
            Dim PointToMove As GPoint = GMapFromPtLatLonToLocalXY(GMap1, New PointLatLng(Latitude, Longitude))
            ' while text is already at this position we move point down
            Dim TextHeight As Integer = Me.Font.Height + 1
            ' Only latitude is tested in the loop, so a label that collides on longitude alone
            ' stays where it is. Each step moves the label one text height down on screen and
            ' converts it back; with a 13 px font, Y grows by 14 px per step until the rounded
            ' latitude is unused.
            While DispToMapLatPositionLst.Contains(Latitude)
                ' New Pos
                PointToMove.Y += TextHeight
                Dim NewPointLatLng As PointLatLng = GMapFromLocalXYToPtLatLng(GMap1, CInt(PointToMove.X), CInt(PointToMove.Y))
                Latitude = Math.Round(NewPointLatLng.Lat, 2)
            End While
        End If
        ' Recorded so that labels placed later in the same redraw avoid this spot.
        DispToMapLatPositionLst.Add(Latitude)
        DispToMapLonPositionLst.Add(Longitude)

        ' Add Custom Display of Transition Text
        Dim gpolygon As GMapTextRectangle = New GMapTextRectangle(New PointLatLng(Latitude, Longitude),
                                                                  SIDToDisplay.Name,
                                                                  New Font("Microsoft Sans Serif", 10), Brushes.White,
                                                                  True, SIDColor)
        ' The Tag holding the SID is how GMap1_MouseUp recognises a label click and knows which
        ' SID to select.
        gpolygon.IsHitTestVisible = True ' we need to set it visible for clicking

        ' draw text where clicked
        gpolygon.Tag = SIDToDisplay

        Overlay.Markers.Add(gpolygon)

        ' Markers are built for enroute, then common, then runway transitions. Only those with a
        ' non-empty waypoint position get one. Each marker is tagged with its transition SID,
        ' which GMap1_MouseUp reads to select both the SID and the transition.
        If DispTransMarker Then

            ' Display SID Transitions Markers
            Dim transLst As New List(Of SID)(SIDToDisplay.EnrouteTransitions)
            If SIDToDisplay.CommonRoutes.Count > 0 Then transLst.AddRange(SIDToDisplay.CommonRoutes)
            If SIDToDisplay.RunwayTransitions.Count > 0 Then transLst.AddRange(SIDToDisplay.RunwayTransitions)
            For Each tsid In transLst
                If tsid.TransitionWaypoint IsNot Nothing Then
                    If tsid.TransitionWaypoint.Position IsNot Nothing Then
                        If Not tsid.TransitionWaypoint.Position.IsEmpty Then
                            Dim transMarker As New GMapMarkerX(tsid.TransitionWaypoint.PositionLatLon, My.Resources.VOR16Blue,
                                       GMapGetZoom(GMap1) * 4) With {.Text = tsid.TransitionWptName,
                                                                     .Tag = tsid,
                                                                     .Brush = Brushes.DarkBlue}
                            Overlay.Markers.Add(transMarker)
                        End If
                    End If
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Builds one path ending at the chosen point: runway transitions first, then common routes if
    ''' the path does not yet end at it, then one enroute transition. That transition is the first
    ''' whose TransitionName equals the point, or else the first whose last leg has that identifier.
    ''' For example, if the runway transition ends at the chosen point, only its legs are drawn.
    ''' </summary>
    Private Sub DisplaySIDRoute(ByVal SIDToDisplay As SID, ByVal selected As String,
                                ByVal Overlay As GMapOverlay, ByVal SIDColor As Color,
                                ByVal DispTransMarker As Boolean, ByVal DisplayText As Boolean)

        Overlay.Clear()
        tableRoute.Controls.Clear()

        ' Path
        Dim path As New List(Of TERP_Leg)

        ' On veut l'arret de la SID sur une transition commune
        ' Si on trouve plusieurs transi communes on prend la premiere
        ' Il faut faire le trait entre l'arret sur transition commune et la derniere transi d'arrivee
        ' 1/ s'il y a des transitions speciales
        For Each sidTrs In SIDToDisplay.RunwayTransitions
            path.AddRange(sidTrs.TERP_Legs.ToArray)
        Next

        ' 2/ S'il y a des transi communes
        If path.Count = 0 OrElse path.Last.Identifier <> selected Then
            For Each sidTrs In SIDToDisplay.CommonRoutes
                path.AddRange(sidTrs.TERP_Legs.ToArray)
            Next
            ' 3/ S'il y a le prolongement sur une transi d'arrivee
            If path.Count = 0 OrElse path.Last.Identifier <> selected Then

                ' 3.1/ On prend la premiere 
                Dim endRterTransition As SID = (From endPoint In SIDToDisplay.EnrouteTransitions Where endPoint.TransitionName = selected).Select(Function(X) X).FirstOrDefault

                ' 3.2 / Si elle n'existe pas, on prend la premiere qui finit sur le point choisi
                If endRterTransition Is Nothing Then
                    endRterTransition = (From endPoint In SIDToDisplay.EnrouteTransitions Where endPoint.TERP_Legs.Count > 0 AndAlso endPoint.TERP_Legs.Last.Identifier = selected).Select(Function(X) X).FirstOrDefault
                End If

                If endRterTransition IsNot Nothing Then path.AddRange(endRterTransition.TERP_Legs.ToArray)

            End If
        End If

        If path.Count <> 0 Then

            ' Distinct drops repeated legs by TERP_Leg equality, keeping the first occurrence and
            ' its order, so legs shared between consecutive transitions appear once.
            path = path.Distinct.ToList

            ' display route
            DisplayRoute(CreateFPRoute(AddFPWaypoints(path.ToList, FPWptOwnerType.SID, SIDToDisplay.Name, Me.Airport.MagVar, SIDToDisplay), Me.Airport, SIDToDisplay.RunwayName, FPWptOwnerType.SID),
                                                       Overlay, GMap1, SIDColor, 4, Brushes.DarkBlue, False, False)

            ' Display Route > RWY markers
            Dim i As Integer = 0
            ' Every leg gets a named marker; table rows are added only when DisplayText is set,
            ' one per consecutive pair of legs with a different identifier and position.
            For Each posiLeg As TERP_Leg In path

                ' Display the name of the point by adding a marker
                Dim AltMarkerRouteX As New GMapMarkerX(posiLeg.PositionLatLon, My.Resources.VOR16Blue, GMapGetZoom(GMap1) * 4)
                AltMarkerRouteX.Text = posiLeg.Identifier
                AltMarkerRouteX.Brush = Brushes.DarkBlue
                Overlay.Markers.Add(AltMarkerRouteX)

                ' Display Route Table Information
                ' - - - - - - - - - - - - - - - - - - - - - - - - - - - - -
                If DisplayText Then

                    ' i advances whenever it is below the last index, whether or not a row was
                    ' added, so it always matches posiLeg's index. A path A, B, C gives rows A
                    ' (start), B and C.
                    If i < path.Count - 1 Then
                        If path(i).Identifier IsNot Nothing AndAlso
                            path(i + 1).Identifier IsNot Nothing AndAlso
                            path(i).Position IsNot Nothing AndAlso
                            (path(i).Identifier <> path(i + 1).Identifier AndAlso
                            Not path(i).Position.Matches(path(i + 1).Position)) Then

                            ' The first row is the start waypoint with zero track, distance and
                            ' altitude. Each later row carries the magnetic course from the
                            ' previous leg, the target leg's altitude constraint and the distance
                            ' returned by the previous leg's default indexer for the next
                            ' position.
                            If tableRoute.Controls.Count = 0 Then
                                Dim ucWptStart As New ucWpt With {
                                    .Identifier = path(i).Identifier,
                                    .Track = 0,
                                    .AltitudeConstraintString = 0,
                                    .TrackDistance = 0}
                                tableRoute.Controls.Add(ucWptStart)
                            End If

                            Dim ucWptEnd As New ucWpt With {.Identifier = path(i + 1).Identifier,
                                                            .Track = Geo.GetMagneticCourseDegrees(path(i).Position, path(i + 1).Position, Me.Airport.MagVar()),
                                                            .AltitudeConstraintString = path(i + 1).AltitudeConstraintString,
                                                            .TrackDistance = path(i)(path(i + 1).Position)}

                            tableRoute.Controls.Add(ucWptEnd)
                        End If
                        i += 1
                    End If

                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Draws one leg list as a route with no markers or labels; the full-SID overload uses it for
    ''' each of its transitions.
    ''' </summary>
    Private Sub DisplaySIDRoute(ByVal SIDToDisplay As SID, ByVal Overlay As GMapOverlay, ByVal SIDColor As Color)

        ' Create route path for identification and display
        DisplayRoute(CreateFPRoute(AddFPWaypoints(SIDToDisplay.TERP_Legs.ToList.ToList, FPWptOwnerType.SID, SIDToDisplay.Name, Me.Airport.MagVar, SIDToDisplay), Me.Airport, SIDToDisplay.RunwayName, FPWptOwnerType.SID),
                     Overlay, GMap1, SIDColor, 4, Brushes.DarkBlue, False, False)

    End Sub

    ''' <summary>
    ''' Adds route-table rows for a pair of flight-plan waypoints, using the same rules as the path
    ''' overload. A start row is added only while the table is empty, and nothing happens if either
    ''' waypoint is Nothing.
    ''' </summary>
    Private Sub DisplayWptOnRouteTable(ByVal FWpt As FPWpt, ByVal NxtWpt As FPWpt)

        If FWpt IsNot Nothing AndAlso NxtWpt IsNot Nothing Then

            Dim newuserControl As New ucWpt
            If tableRoute.Controls.Count = 0 Then
                newuserControl = New ucWpt
                newuserControl.Identifier = FWpt.Identifier
                newuserControl.Track = 0
                newuserControl.AltitudeConstraintString = 0
                newuserControl.TrackDistance = 0
                tableRoute.Controls.Add(newuserControl)
            End If

            newuserControl = New ucWpt
            newuserControl.Identifier = NxtWpt.Identifier
            newuserControl.Track = Geo.GetMagneticCourseDegrees(FWpt.Position, NxtWpt.Position, Me.Airport.MagVar())
            newuserControl.AltitudeConstraintString = NxtWpt.AltitudeConstraintString
            newuserControl.TrackDistance = FWpt(NxtWpt.Position)
            tableRoute.Controls.Add(newuserControl)

        End If

    End Sub

    ''' <summary>
    ''' For each SID entry serving runway Selected, or with an empty TransitionName, it builds one
    ''' SIDPlan per distinct transition name sharing that SID's name. For example, entries named
    ''' ABC1A with TransitionName "09", "" and "XYZ" and Selected "09" give 2 matching entries × 3
    ''' names = 6 plans, some of them repeated.
    ''' </summary>
    Private Function GetTransitionSIDPlanInfo(ByVal Selected As String) As List(Of SIDPlan)

        ' Create a new List of SIDPlan
        Dim sidPlanLst As New List(Of SIDPlan)

        ' Get all SID
        Dim sids As List(Of SID) = (From airpSids In Me.Airport.SIDs
                                    Where airpSids.TransitionName = Selected OrElse
                                    airpSids.TransitionName = ""
                                    Select airpSids).ToList

        For Each sid In sids

            ' Get all possible Transitions for this SID
            Dim SIDEnrTrans As List(Of String) = (From airpSids In Me.Airport.SIDs
                                                  Where airpSids.Name = sid.Name
                                                  Select airpSids.TransitionName).Distinct.ToList
            For Each entran In SIDEnrTrans

                Dim sidPlan As New SIDPlan
                sidPlan.InitSID(Me.Airport, sid.Name, entran, Selected)
                sidPlanLst.Add(sidPlan)

            Next

        Next

        Return sidPlanLst

    End Function

    ''' <summary>
    ''' Empty when no airport is loaded, so the Airport setter treats any airport with a non-empty
    ''' code as new.
    ''' </summary>
    Public ReadOnly Property AirportICAO As String
        Get
            If Me.Airport IsNot Nothing Then
                Return Me.Airport.ICAO_Code
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' While True, marker clicks are ignored; the Airport setter holds it during rebuilds.
    ''' </summary>
    Dim IsMarkerClick As Boolean
    ''' <summary>
    ''' Recorded by OnMarkerClick and acted on in MouseUp, so selection happens only when the button
    ''' is released.
    ''' </summary>
    Dim ClickedGMapMarker As GMapMarker
    Dim clickedColor As System.Drawing.Color
    ''' <summary>
    ''' The marker is cleared only when its Tag is a SID; any other marker stays recorded and is
    ''' checked again on the next mouse-up. Tag members are read through late binding, which Option
    ''' Strict Off allows.
    ''' </summary>
    Private Sub GMap1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles GMap1.MouseUp

        If ClickedGMapMarker IsNot Nothing Then

            ' check if we have tag
            If ClickedGMapMarker.Tag IsNot Nothing AndAlso TypeOf ClickedGMapMarker.Tag Is SID Then

                ' Clicked on a RWY Marker to display all SIDs Routes
                If TypeOf ClickedGMapMarker Is GMapTextRectangle Then

                    GMapSIDsTransRouteOverlay.Clear()

                    ' Get SID route color
                    clickedColor = CType(ClickedGMapMarker.Tag.RouteColor, System.Drawing.Color)
                    ' Going through the placeholder redraws all SIDs and guarantees a change event
                    ' even when the same SID is clicked again; selecting the name then shows that
                    ' SID alone.
                    cbSIDs.SelectedIndex = 0
                    cbSIDs.SelectedItem = ClickedGMapMarker.Tag.Name

                ElseIf TypeOf ClickedGMapMarker Is GMapMarkerX Then  ' clicked on a SID Transition Identifier Marker

                    SelectedSIDName = CStr(ClickedGMapMarker.Tag.Name)

                    If bsSIDs.Count > 0 Then
                        bsSIDs.Position = 0
                        ' Changing the SID position runs cbSIDs_SelectedIndexChanged, which
                        ' rebuilds bsPossibleTransPts before the transition is chosen below.
                        bsSIDs.Position = bsSIDs.IndexOf(SelectedSIDName)
                    End If

                    SelectedSIDEnrouteTransitionName = CStr(ClickedGMapMarker.Tag.TransitionName)
                    ' More than 2 entries means the placeholder plus at least two points; with a
                    ' single point, the SID handler has already selected it by itself.
                    If bsPossibleTransPts.Count > 2 Then
                        GMapSIDsTransRouteOverlay.Clear()
                        bsPossibleTransPts.Position = 0
                        bsPossibleTransPts.Position = bsPossibleTransPts.IndexOf(SelectedSIDEnrouteTransitionName)
                    End If

                End If

                ClickedGMapMarker = Nothing

            End If

        End If

    End Sub

    Private Sub GMap1_Marker_Click(ByVal m As GMapMarker, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GMap1.OnMarkerClick
        ' Only remembers the marker; GMap1_MouseUp does the work.
        If Not IsMarkerClick Then ClickedGMapMarker = m
    End Sub

    ''' <summary>
    ''' Returns No when no SID or runway name is set. It stays open with a message while the
    ''' placeholder is selected. Otherwise it returns OK or Cancel depending on whether
    ''' CreateSIDPlan produced a plan, and then hides the form.
    ''' </summary>
    Private Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click

        ' control datasources
        If String.IsNullOrEmpty(SelectedSIDName) OrElse String.IsNullOrEmpty(SelectedSIDRunwayName) Then
            DialogResult = Windows.Forms.DialogResult.No
        Else
            If cbSIDs.SelectedIndex = 0 Then
                MsgBox("No SID selected", MsgBoxStyle.MsgBoxSetForeground Or CType(262144, MsgBoxStyle), "Add SID to Flight Plan")
                Return
            Else
                ' SelectedSIDEnrouteTransitionName is empty here when "None, Display DEP Route"
                ' was chosen.
                SelectedSIDPlan = Airport.CreateSIDPlan(Me.SelectedSIDRunwayName, Me.SelectedSIDName, Me.SelectedSIDEnrouteTransitionName)
                If SelectedSIDPlan IsNot Nothing Then
                    DialogResult = Windows.Forms.DialogResult.OK
                Else
                    DialogResult = Windows.Forms.DialogResult.Cancel
                End If
            End If
        End If

        Me.Hide()
    End Sub

    ''' <summary>
    ''' Records the combo's runway as the user's departure runway and returns Yes; a blank selection
    ''' leaves the form open and unchanged.
    ''' </summary>
    Private Sub btnSetRwy_Click(sender As Object, e As EventArgs) Handles btnSetRwy.Click

        Dim selected = cbRunways.SelectedItem
        If Not String.IsNullOrEmpty(selected) Then
            Airport.UserSelectedDepRwy = Airport.GetRunway(selected)
            DialogResult = Windows.Forms.DialogResult.Yes
            Me.Hide()
        End If

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ' Name The form result
    Public Result As System.Windows.Forms.DialogResult

    ''' <summary>
    ''' Returns No, the same result btnLoad gives when no SID or runway is set.
    ''' </summary>
    Private Sub btnUnload_Click(sender As Object, e As EventArgs) Handles btnUnload.Click
        DialogResult = Windows.Forms.DialogResult.No
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Applies the airport's recommended plan. UpdateDatasources runs first because it rebinds
    ''' bsSIDs; the SID index change then rebinds the transition list, so the transition is selected
    ''' last.
    ''' </summary>
    Private Sub btnSelectRecommendedSID_Click(sender As Object, e As EventArgs) Handles btnSelectRecommendedSID.Click
        If Airport.RecommendedSIDPlan IsNot Nothing Then
            SelectedSIDPlan = Airport.RecommendedSIDPlan
            UpdateDatasources(SelectedSIDPlan.RunwayName)
            SelectedSIDName = SelectedSIDPlan.Name
            SelectedSIDRunwayName = SelectedSIDPlan.RunwayName
            SelectedSIDEnrouteTransitionName = SelectedSIDPlan.EnrouteTransitionName
            bsRunways.Position = bsRunways.IndexOf(SelectedSIDRunwayName)
            cbSIDs.SelectedIndex = cbSIDs.Items.IndexOf(SelectedSIDName)
            bsPossibleTransPts.Position = bsPossibleTransPts.IndexOf(SelectedSIDEnrouteTransitionName)
        End If
    End Sub

    ''' <summary>
    ''' Matches the second argument against item.Name and the first against TransitionName, also
    ''' accepting entries with an empty TransitionName; callers take the first match.
    ''' </summary>
    Private Function GetSIDsPerRunway(ByVal RwyName As String, ByVal SIDTransition As String) As List(Of SID)
        Return (From item In Me.Airport.SIDs
                Where item.Name = SIDTransition AndAlso (item.TransitionName = RwyName OrElse item.TransitionName = "")).Select(Function(X) X).ToList
    End Function

    Private Function GetSIDsPerRunway(ByVal RwyName As String) As List(Of SID)
        ' Returns an empty list when the airport has no SID collection.
        If Me.Airport.SIDs Is Nothing Then Return New List(Of SID)
        Return (From item In Me.Airport.SIDs
                Where item.TransitionName = RwyName OrElse item.TransitionName = "").Select(Function(X) X).ToList
    End Function

    ''' <summary>
    ''' Entries with an empty TransitionName are offered for every runway; names are distinct, in
    ''' the order they are first found.
    ''' </summary>
    Private Function GetSIDTransitionsPerRunway(ByVal RwyName As String) As List(Of String)
        ' return a List of all Names of SIDs for this runway
        If Me.Airport.SIDs Is Nothing Then Return New List(Of String)
        Return (From item In Me.Airport.SIDs
                Where item.TransitionName = RwyName OrElse item.TransitionName = "").Select(Function(X) X.Name).Distinct.ToList
    End Function

    ''' <summary>
    ''' Collects transition waypoint identifiers for every entry with that SID name, whatever its
    ''' runway, skipping entries without a waypoint or identifier.
    ''' </summary>
    Private Function GetSIDTransitionPoints(ByVal SIDName As String) As List(Of String)
        ' return a List of all Transition Waypoints of this SID
        Return (From item In Me.Airport.SIDs
                Where item.Name = SIDName AndAlso item.TransitionWaypoint IsNot Nothing AndAlso item.TransitionWaypoint.Identifier IsNot Nothing).Select(Function(X) X.TransitionWaypoint.Identifier).Distinct.ToList
    End Function

    ''' <summary>
    ''' Returns distinct SID names whose transition waypoint identifier equals the argument.
    ''' </summary>
    Private Function GetSIDsPerRunwayTransition(ByVal RwyNameTransition As String) As List(Of String)
        Return (From item In Me.Airport.SIDs
                Where item.TransitionWaypoint IsNot Nothing AndAlso item.TransitionWaypoint.Identifier = RwyNameTransition).Select(Function(X) X.Name).Distinct.ToList
    End Function

    ''' <summary>
    ''' Does nothing for an empty name. Otherwise it records the runway, sets or clears
    ''' UserSelectedDepRwy according to gForceDepRwy, redraws all SIDs and zooms to fit them.
    ''' </summary>
    Private Sub UpdateDatasources(ByVal RwyName As String)
        If Not String.IsNullOrEmpty(RwyName) Then
            SelectedSIDRunwayName = RwyName
            If gForceDepRwy Then
                Airport.UserSelectedDepRwy = Airport.GetRunway(RwyName)
            Else
                Airport.UserSelectedDepRwy = Nothing
            End If
            DisplayAllSIDs(RwyName)
            GMapZoomAndCenterRoutes(GMap1, GMapSIDsRouteOverlay.Id)
        End If
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted is raised only for a user choice, so the position changes made in
    ''' the Airport setter do not come through here.
    ''' </summary>
    Private Sub cbRwy_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbRunways.SelectionChangeCommitted
        Dim selected = cbRunways.SelectedItem
        Me.Cursor = Cursors.WaitCursor
        UpdateDatasources(selected)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cbSIDs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbSIDs.SelectedIndexChanged

        If IsUpdating Then Exit Sub
        ' SelectedItem is Nothing when the list is empty, and then nothing is done.
        If cbSIDs.SelectedItem IsNot Nothing Then

            Cursor = Cursors.WaitCursor

            ' Something has been selected
            If cbSIDs.SelectedItem <> "None, Continue to SIDs Selection ... " Then

                SelectedSIDName = cbSIDs.SelectedItem

                ' Populate the Possible SID Points of Transition
                Dim strlst As List(Of String) = (GetSIDTransitionPoints(SelectedSIDName))
                ' This placeholder text must match the literal tested in
                ' cbPossibleTransPts_SelectedIndexChanged.
                strlst.Insert(0, "None, Display DEP Route")
                bsPossibleTransPts.DataSource = strlst
                bsPossibleTransPts.Position = 0
                ' Uses the first SID entry for the selected runway, or one with an empty
                ' TransitionName.
                Dim sid As SID = GetSIDsPerRunway(SelectedSIDRunwayName, SelectedSIDName).FirstOrDefault
                ' display on map the seleted SID Routes
                GMapSIDsTransRouteOverlay.Clear()
                tableRoute.Controls.Clear()
                If sid IsNot Nothing Then

                    ' Check if we have only one trans
                    If cbPossibleTransPts.Items.Count = 2 Then

                        bsPossibleTransPts.Position = 1

                    Else

                        GMapSIDsRouteOverlay.IsVisibile = False
                        DisplaySIDRoute(sid, GMapSIDsTransRouteOverlay, sid.RouteColor, True)
                        GMapSIDsTransRouteOverlay.IsVisibile = True
                        GMapZoomAndCenterRoutes(GMap1, GMapSIDsTransRouteOverlay.Id)

                    End If

                End If

            Else

                tableRoute.Controls.Clear()
                bsPossibleTransPts.DataSource = Nothing
                DisplayAllSIDs(SelectedSIDRunwayName)
                GMapZoomAndCenterRoutes(GMap1, GMapSIDsRouteOverlay.Id)

            End If

            Cursor = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Does nothing until a SID is chosen; an empty item, such as after the list is unbound, also
    ''' stops it before drawing.
    ''' </summary>
    Private Sub cbPossibleTransPts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPossibleTransPts.SelectedIndexChanged

        If Not String.IsNullOrEmpty(SelectedSIDName) Then

            Cursor = Cursors.WaitCursor

            SelectedSIDEnrouteTransitionName = cbPossibleTransPts.SelectedItem

            If Not String.IsNullOrEmpty(SelectedSIDEnrouteTransitionName) Then

                GMapSIDsTransRouteOverlay.Clear()

                ' Any real point draws the path from the runway to that point and fills the leg
                ' table.
                If SelectedSIDEnrouteTransitionName <> "None, Display DEP Route" Then

                    Dim sid As SID = GetSIDsPerRunway(SelectedSIDRunwayName, SelectedSIDName).FirstOrDefault

                    GMapSIDsRouteOverlay.IsVisibile = False
                    If sid IsNot Nothing Then
                        DisplaySIDRoute(sid, SelectedSIDEnrouteTransitionName, GMapSIDsTransRouteOverlay, sid.RouteColor, True, True)
                    End If
                    GMapSIDsTransRouteOverlay.IsVisibile = True
                    GMapZoomAndCenterRoutes(GMap1, GMapSIDsTransRouteOverlay.Id)
                Else
                    ' Choosing "None" stores an empty transition, so btnLoad asks CreateSIDPlan
                    ' for the SID without an enroute transition.
                    SelectedSIDEnrouteTransitionName = ""
                    ' First Draw All SID
                    Dim sid As SID = GetSIDsPerRunway(SelectedSIDRunwayName, SelectedSIDName).FirstOrDefault

                    ' display on map the seleted SID Routes
                    tableRoute.Controls.Clear()
                    GMapSIDsRouteOverlay.IsVisibile = False
                    If sid IsNot Nothing Then
                        DisplaySIDRoute(sid, GMapSIDsTransRouteOverlay, sid.RouteColor, True)
                    End If
                    GMapSIDsTransRouteOverlay.IsVisibile = True
                    GMapZoomAndCenterRoutes(GMap1, GMapSIDsTransRouteOverlay.Id)
                End If

            End If

            Cursor = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Steps back one level, from a chosen transition to its placeholder, or else from a chosen SID
    ''' to the SID placeholder. The position change runs the matching handler, which redraws.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        ' update cbpossibletransition box
        Me.Cursor = Cursors.WaitCursor

        If bsPossibleTransPts.Position > 0 Then
            bsPossibleTransPts.Position = 0
        ElseIf bsSIDs.Position > 0 Then
            bsSIDs.Position = 0
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Ignored with no airport loaded, so the global flag is unchanged. Otherwise the flag is saved
    ''' through gAppDataMgr. Forcing with a stored user runway redraws for that runway; forcing
    ''' without one takes the combo's runway, and unforcing clears it.
    ''' </summary>
    Private Sub chkForceDepRwy_CheckedChanged(sender As Object, e As EventArgs) Handles chkForceDepRwy.CheckedChanged
        If Airport IsNot Nothing Then
            gForceDepRwy = chkForceDepRwy.Checked
            gAppDataMgr.SetBooleanValue("gForceDepRwy", gForceDepRwy, True)
            ' Select Runway Name in cbRwy
            If gForceDepRwy AndAlso Airport.UserSelectedDepRwy IsNot Nothing Then
                UpdateDatasources(Airport.UserSelectedDepRwy.Name)
            Else
                If gForceDepRwy AndAlso cbRunways.SelectedItem IsNot Nothing Then
                    Airport.UserSelectedDepRwy = Airport.GetRunway(CStr(cbRunways.SelectedItem))
                Else
                    Airport.UserSelectedDepRwy = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting Checked raises CheckedChanged when the value differs, which stores the same flag
    ''' again.
    ''' </summary>
    Private Sub frmSIDs_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        ' synch graphic for forcing DEP Runway
        If Me.Visible Then chkForceDepRwy.Checked = gForceDepRwy
    End Sub
End Class
