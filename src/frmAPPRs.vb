' Runs an approach picker for one airport. Setting Airport chooses an arrival runway, centres the
' map and fills bsRunways. From there, runway, approach and transition choices cascade through
' UpdateMapRunways, UpdateMapIAPs and the combo-box handlers, and each step rebuilds the
' binding-source lists and redraws routes on GMap overlays. DisplayApproach and DisplayTransition
' turn legs into flight-plan waypoints, draw them on mTransitionOverlay and list them as ucWpt
' rows in tableRoute. The shared flag mLoading keeps handlers and setters quiet while lists are
' being replaced. Every exit button reports through DialogResult and hides the form instead of
' closing it, and Load also writes the built ApproachPlan to gGPSFlightPlan.
Imports GMap.NET.WindowsForms
Imports GMap.NET


Public Class frmAPPRs

  Private mApproachPlan As ApproachPlan
  ''' <summary>
  ''' The Load handler adds these five overlays to GMap1 in this order. Every approach and
  ''' transition route goes onto mTransitionOverlay, so clearing it wipes all drawn routes at once.
  ''' </summary>
  Private mRunwayOverlay As New GMapOverlay("Runways")
  Private mAirportDataOverlay As New GMapOverlay("AirportData")
  Private mTransitionOverlay As New GMapOverlay("Transitions")
  Private mCenterlineOverlay As New GMapOverlay("Centerline")
  Private mAirportInfoOverlay As New GMapOverlay("AirportInfo")
  Private m_drawImage As Bitmap
  Private mRecommendedApproachPlan As ApproachPlan
  Private mCurrentApproachName As String
  Private mCurrentTransName As String
  ''' <summary>
  ''' Index 0 draws the final approach and higher indices draw transitions. The transitions handler
  ''' uses bsTransitions.Position + 1 as the index, while UpdateMapIAPs uses the transition's own
  ''' index + 1.
  ''' </summary>
  Private mTransitionColors = New Color() {Color.Blue, Color.Red, Color.DarkGreen, Color.SaddleBrown, Color.BlueViolet, Color.DarkSlateBlue, Color.Crimson, Color.Teal, Color.Chocolate, Color.DarkOrange, Color.Firebrick, Color.MediumTurquoise, Color.Crimson, Color.DarkGoldenrod, Color.DarkRed, Color.DodgerBlue, Color.RosyBrown, Color.Sienna, Color.Violet, Color.Gold, Color.Tomato}
  ''' <summary>
  ''' While True, the approach and transition selection handlers do nothing, and the
  ''' SelectedApproachPlan and SelectedTransition setters do not move binding positions.
  ''' </summary>
  Private mLoading As Boolean
  Private mCurrentRunwayName As String

  ''' <summary>
  ''' btnLoad reads this: Nothing makes Load return DialogResult.No, and otherwise a new
  ''' ApproachPlan is built from it.
  ''' </summary>
  Private mSelectedFINALApproach As FINALApproach
  Public Property SelectedFINALApproach() As FINALApproach
    Get
      Return mSelectedFINALApproach
    End Get
    Set(ByVal value As FINALApproach)
      mSelectedFINALApproach = value
    End Set
  End Property

  Private mSelectedRunwayName As String
  Public Property SelectedRunwayName() As String
    Get
      Return mSelectedRunwayName
    End Get
    Set(ByVal value As String)
      mSelectedRunwayName = value
    End Set
  End Property

  Private mSynchContext As Threading.SynchronizationContext
  Public Property SynchContext() As Threading.SynchronizationContext
    Get
      Return mSynchContext
    End Get
    Set(ByVal value As Threading.SynchronizationContext)
      mSynchContext = value
      ' The info panel posts through the same context (frmSIDs/frmSTARs give theirs one in the
      ' designer); without it, setting Airport before the window loads fails.
      UcMapInfo1.SynchContext = TryCast(value, WindowsFormsSynchronizationContext)
    End Set
  End Property


  ''' <summary>
  ''' Runs Action on the thread that owns SynchContext through Send, which blocks until the action
  ''' has finished. SynchContext must be set before any call, because the call dereferences it.
  ''' </summary>
  Public Sub UIBindingSourceAction(Of T As BindingSource)(ByVal control As T, ByVal Action As Action(Of BindingSource))
    SynchContext.Send(New Threading.SendOrPostCallback(
                    Sub() Action.Invoke(control)), Nothing)
  End Sub

  Public Sub UIAction(Of T As Control)(ByVal control As T, ByVal Action As Action(Of Control))
    SynchContext.Send(New Threading.SendOrPostCallback(
                    Sub() Action.Invoke(control)), Nothing)
  End Sub

  ''' <summary>
  ''' Overlays and map settings are installed once here. The runway combo is then restored from
  ''' SelectedRunwayName when the caller set one before the form loaded.
  ''' </summary>
  Private Sub frmEnrouteTransitions_Load(sender As Object, e As EventArgs) Handles Me.Load
    GMap1.MapProvider = gTopoMapSource

    m_drawImage = My.Resources.UpArrow16Trans
    GMap1.Overlays.Add(mRunwayOverlay)
    GMap1.Overlays.Add(mTransitionOverlay)
    GMap1.Overlays.Add(mCenterlineOverlay)
    GMap1.Overlays.Add(mAirportDataOverlay)
    GMap1.Overlays.Add(mAirportInfoOverlay)

    GMap1.DragButton = Windows.Forms.MouseButtons.Left
    GMap1.MinZoom = 6
    GMap1.MouseWheelZoomEnabled = True
    GMap1.MouseWheelZoomType = GMap.NET.MouseWheelZoomType.ViewCenter
    If Not String.IsNullOrEmpty(SelectedRunwayName) Then
      cbRunways.SelectedItem = SelectedRunwayName
    End If
    Me.Visible = False
  End Sub

  Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
    ' Index 0 is always APPR_TRANS_NONE (see GetTransitions), so going back makes the transitions
    ' handler redraw the approach with all its transitions.
    If cbTransitions.SelectedIndex > 0 Then
      cbTransitions.SelectedIndex = 0
    End If
  End Sub

  Private Sub cbApproaches_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbApproaches.SelectedIndexChanged
    If mLoading = False Then
      ' Acts only once an approach is already current (set by UpdateMapIAPs or
      ' UpdateApproachPlan), so the first fill of the approach list does not trigger a redraw by
      ' itself.
      If Not String.IsNullOrEmpty(mCurrentApproachName) Then
        mCurrentApproachName = cbApproaches.SelectedItem
        If Not String.IsNullOrEmpty(mCurrentApproachName) Then
          UpdateMapIAPs(mCurrentApproachName)
          ' Position 0 is the "none" transition, so each new approach starts with no transition
          ' chosen.
          bsTransitions.Position = 0
        End If
      End If
    End If
  End Sub

  Private Sub cbTransitions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTransitions.SelectedIndexChanged
    If mLoading = False Then
      If Not String.IsNullOrEmpty(mCurrentApproachName) Then
        Cursor = Cursors.WaitCursor
        ' Both the waypoint table and the route overlay are emptied first, because each case below
        ' appends rows and routes instead of replacing them.
        tableRoute.Controls.Clear()
        mTransitionOverlay.Clear()
        mCurrentTransName = cbTransitions.SelectedItem
        bsTransitions.Position = bsTransitions.IndexOf(mCurrentTransName)
        ' The approach is looked up again from its name on every change, so ActiveAPPRTransition
        ' is set on the object currently in Airport.FINALApproaches.
        SelectedFINALApproach = GetFINALApproach(mCurrentApproachName)
        If mCurrentTransName IsNot Nothing Then
          Select Case True
            ' The "none" entry redraws the approach together with every transition through
            ' UpdateMapIAPs, and clears the active transition.
            Case mCurrentTransName = APPR_TRANS_NONE
              UpdateMapIAPs(mCurrentApproachName)
              SelectedFINALApproach.ActiveAPPRTransition = Nothing
            ' GetTransitions builds this entry as VECTORS_TO_FINAL plus the first leg's
            ' identifier, and it is matched here by a case-insensitive "VECTOR" prefix.
            Case mCurrentTransName.ToUpper.StartsWith("VECTOR")
              SelectedFINALApproach.ActiveAPPRTransition = Nothing
              DisplayVectorsToIAF(SelectedFINALApproach, mTransitionOverlay, GMap1)
              '
              ' display final approach legs
              '
              DisplayApproach(SelectedFINALApproach, True, True)

            Case Else
              SelectedTransition = SelectedFINALApproach.GetTransition(mCurrentTransName)
              SelectedFINALApproach.ActiveAPPRTransition = SelectedTransition
              If SelectedTransition IsNot Nothing Then
                ' Example: the first named transition sits at Position 2, after "none" and the
                ' vectors entry, so it is drawn in mTransitionColors(3), SaddleBrown.
                DisplayTransition(SelectedTransition, mTransitionColors(bsTransitions.Position + 1), True, True)
              End If
              DisplayApproach(SelectedFINALApproach, True, True)
          End Select
        End If
        Cursor = Cursors.Default
      End If
    End If
  End Sub

  Private Sub btnSelectRecommendedApproach_Click(sender As Object, e As EventArgs) Handles btnSelectRecommendedApproach.Click
    Dim prefApproach As FINALApproach = Airport.GetPreferredFINALAppr(SelectedRunwayName, Nothing)
    If prefApproach IsNot Nothing Then
      ' Unknown and visual or VFR pattern types are skipped, so the button does nothing for them
      ' and the current selection stays.
      If Not {ApproachType.Unknown, ApproachType.VFROverheadPattern, ApproachType.VFRPattern, ApproachType.VisualStraightIn}.Contains(prefApproach.ApprType.Value) Then
        Dim ap As New ApproachPlan(prefApproach)
        SelectedApproachPlan = ap
        SelectedRunwayName = SelectedApproachPlan.RunwayName
        SelectedTransition = SelectedApproachPlan.ApproachTransition
        lblRecommendedApproach.Text = SelectedApproachPlan.FullName
        UpdateApproachPlan(SelectedApproachPlan, True)
      End If
    End If
  End Sub

  Private Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
    If SelectedFINALApproach Is Nothing Then
      DialogResult = Windows.Forms.DialogResult.No
    Else
      DialogResult = Windows.Forms.DialogResult.OK
      mCurrentTransName = bsTransitions.Current
      ' The plan is built from SelectedFINALApproach, whose ActiveAPPRTransition the transitions
      ' handler has already set, so the chosen transition travels with it.
      SelectedApproachPlan = New ApproachPlan(SelectedFINALApproach)
      gGPSFlightPlan.ActiveApproachPlan = SelectedApproachPlan
      Airport.UserSelectedArrRwy = Me.SelectedApproachPlan.Runway
    End If
    Me.Hide()
  End Sub

  Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
    DialogResult = Windows.Forms.DialogResult.Cancel
    Me.Hide()
  End Sub

  Private Sub btnUnload_Click(sender As Object, e As EventArgs) Handles btnUnload.Click
    ' Clears the global approach plan and returns No, the same result Load gives when nothing is
    ' selected.
    gGPSFlightPlan.ActiveApproachPlan = Nothing
    DialogResult = Windows.Forms.DialogResult.No
    Me.Hide()
  End Sub

  Private Sub btnSetRwy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetRwy.Click
    Dim selrwyName = cbRunways.SelectedItem
    ' The blank first entry of the runway list is ignored. The button is shown only while
    ' chkForceArrRwy is checked, and it reports Yes to the caller.
    If Not String.IsNullOrEmpty(selrwyName) Then
      Airport.UserSelectedArrRwy = Airport.GetRunway(selrwyName)
      DialogResult = Windows.Forms.DialogResult.Yes
      Me.Hide()
    End If
  End Sub

  ''' <summary>
  ''' SelectionChangeCommitted fires only for user picks, so the code below can move
  ''' bsRunways.Position without recursing into this handler.
  ''' </summary>
  Private Sub cbRunways_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbRunways.SelectionChangeCommitted
    Me.Cursor = Cursors.WaitCursor
    Dim selrwyName = cbRunways.SelectedItem
    UpdateMapRunways(selrwyName)
    Me.Cursor = Cursors.Default
  End Sub

  Private Sub GMap1_MouseUp(sender As Object, e As MouseEventArgs) Handles GMap1.MouseUp
    ' OnMarkerClick only remembers the marker. The work happens on mouse-up, so a click that ends
    ' a drag still acts on the marker clicked last.
    If mCurrMarker IsNot Nothing Then
      If SelectedFINALApproach Is Nothing Then
        If String.IsNullOrEmpty(mCurrentApproachName) Then
          Exit Sub
        Else
          SelectedFINALApproach = GetFINALApproach(mCurrentApproachName)
        End If
      End If
      If mCurrMarker.Tag IsNot Nothing Then
        Me.Cursor = Cursors.WaitCursor
        ' The marker's Tag must expose FixIdentifier. That fix name is treated as a transition
        ' name in bsTransitions.
        mCurrentTransName = mCurrMarker.Tag.FixIdentifier
        ' Moving to 0 first makes the next assignment a real position change, so the bound combo
        ' re-raises its selection even when the target index equals the old position.
        bsTransitions.Position = 0
        bsTransitions.Position = bsTransitions.IndexOf(mCurrentTransName)
        Me.Cursor = Cursors.Default
      End If
      mCurrMarker = Nothing
    End If
  End Sub

  Private mCurrMarker As GMapMarker
  Private Sub GMap1_OnMarkerClick(item As GMapMarker, e As MouseEventArgs) Handles GMap1.OnMarkerClick
    mCurrMarker = item
  End Sub

  Private mAirport As Airport
  Public Property Airport() As Airport
    Get
      Return mAirport
    End Get
    Set(ByVal value As Airport)
      If value IsNot Nothing Then
        ' The runway choice runs only for a different airport. Priority: the user-forced runway,
        ' then an existing active runway, then the simulator's runway when gMatchSIMRwy is set and
        ' a name comes back, then GetIFRArrivalRunway.
        If Not value.Equals(mAirport) Then
          Dim rwy As Runway
          If gForceArrRwy AndAlso value.UserSelectedArrRwy IsNot Nothing Then
            rwy = value.UserSelectedArrRwy
          Else
            If value.ActiveArrivalRunway Is Nothing Then
              If gSim IsNot Nothing AndAlso gMatchSIMRwy Then
                Dim rName As String = gSim.GetSIMActiveRunwayName(value.ICAO_Code, True)
                If String.IsNullOrEmpty(rName) Then
                  rwy = value.GetIFRArrivalRunway
                Else
                  rwy = value.GetRunway(rName)
                End If
              Else
                rwy = value.GetIFRArrivalRunway
              End If
            Else
              rwy = value.ActiveArrivalRunway
            End If
          End If
          value.ActiveArrivalRunway = rwy
        End If
        ' mLoading stays True while the map and info panel are rebuilt. It is cleared before
        ' bsRunways is filled so the runway and approach cascade can run.
        mLoading = True
        mAirport = value

        mAirportInfoOverlay.Clear()
        UcMapInfo1.InfoObject = value
        UcMapInfo1.UpdateInfoObject(False)
        Dim runwayNames As New List(Of String)
        GMapSetPosition(GMap1, value.PositionLatLon)
        GMapSetZoom(GMap1, 9)

        Dim apMarker As GMapMarkerX
        ' With no runways the marker gets heading 360. Otherwise it is turned to the longest
        ' runway's heading.
        If Airport.Runways.Count = 0 Then
          apMarker = New GMapMarkerX(Airport.Position.GMapPoint, My.Resources.AirportVFRMultiRWBlue, GMapGetZoom(GMap1), 360)
        Else
          apMarker = New GMapMarkerX(Airport.Position.GMapPoint, My.Resources.AirportVFRMultiRWBlue, GMapGetZoom(GMap1), Airport.LongestRunway.Heading)
        End If
        apMarker.IsHitTestVisible = False
        GMapAddMarkerToOverlay(GMap1, mAirportInfoOverlay, apMarker)
        GMapUpdateMarkerLocalPosition(GMap1, apMarker)
        If value.FINALApproaches Is Nothing OrElse value.FNLApproaches.Count = 0 Then
          cbApproaches.Text = "No Approaches in Database"
          Dim fnt As New Font("Arial", 16, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Pixel)
          ' The text marker is placed 10 NM along radial 180, south of the airport position.
          Dim nowayMarker = New GMapMarkerText(Geo.GetLatLonOfRadialDistanceNM(value.Position, 180, 10).GMapPoint, "No Runways defined at " + value.ICAO_Code, fnt, Brushes.DarkBlue)
          mAirportInfoOverlay.Markers.Add(nowayMarker)
        End If
        ' The list is distinct and sorted, then a blank entry and "All Runways" are put ahead of
        ' it. Example: runways 09 and 27 give {"", "All Runways", "09", "27"}.
        runwayNames = (From rwy As Runway In Airport.Runways
                      Select rwy.Name Distinct Order By Name).ToList
        runwayNames.Insert(0, "All Runways")
        runwayNames.Insert(0, "")

        mLoading = False
        bsRunways.DataSource = runwayNames
        If bsRunways.Count > 0 Then
          If Airport.ActiveArrivalRunway IsNot Nothing AndAlso Not String.IsNullOrEmpty(Airport.ActiveArrivalRunway.Name) Then
            bsRunways.Position = 0
            bsRunways.Position = bsRunways.IndexOf(Airport.ActiveArrivalRunway.Name)
            ' When the lookup leaves the position at 0, moving to 1 and back forces a change
            ' notification so the combo shows the blank entry.
            If bsRunways.Position = 0 Then
              bsRunways.Position = 1
              bsRunways.Position = 0
            End If
            bsRunways.ResetBindings(False)
            mCurrentRunwayName = bsRunways.Current
            ' The active runway's approaches, preferred approach and transitions are drawn
            ' straight away through UpdateMapRunways.
            UpdateMapRunways(bsRunways.Current)
          End If
        End If
      Else
        ' Assigning Nothing resets every list, selection and overlay, leaving the form empty.
        mAirport = Nothing
        bsAirport.DataSource = Nothing
        bsRunways.DataSource = Nothing
        SelectedApproachPlan = Nothing
        mCurrentApproachName = ""
        SelectedRunwayName = ""
        SelectedTransition = Nothing

        mCurrentTransName = ""
        GMapClearAllOverlays(GMap1)
        bsApproaches.DataSource = Nothing
        bsPossibleTransPts.Clear()
      End If
    End Set
  End Property

  Public Property AirportICAO() As String
    Get
      If Airport IsNot Nothing Then
        Return Airport.ICAO_Code
      End If
      Return ""
    End Get
    Set(ByVal value As String)
      ' The airport is fetched again only when the code differs from the loaded one, so setting
      ' the same ICAO twice keeps the current selections.
      If Airport Is Nothing OrElse Airport.ICAO_Code <> value Then
        Airport = FlightData.GetAirport(value, True, True)
      End If
    End Set
  End Property



  Private Sub DisplayApproach(ByVal theApproach As FINALApproach, ByVal isSel As Boolean, ByVal bListAllWpts As Boolean)
    If theApproach Is Nothing Then Exit Sub
    ' FinalApproachLegs is filled once from TERP_Legs with the missed-approach legs cut off.
    ' Example: 8 legs with MissedApproachStartIndex 5 keeps legs 0 to 4.
    If theApproach.FinalApproachLegs Is Nothing OrElse theApproach.FinalApproachLegs.Count = 0 Then
      theApproach.FinalApproachLegs = theApproach.TERP_Legs.ToList()
      If theApproach.MissedApproachStartIndex.HasValue Then
        theApproach.FinalApproachLegs.RemoveRange(theApproach.MissedApproachStartIndex, theApproach.FinalApproachLegs.Count - theApproach.MissedApproachStartIndex)
      End If
    End If

    Dim finalFPWpts = AddFPWaypoints(theApproach.FinalApproachLegs.ToList(), FPWptOwnerType.APPR, theApproach.Name, Airport.MagVar, theApproach)
    Dim routeFPWpts = CreateFPRoute(finalFPWpts, Airport, theApproach.RunwayName, FPWptOwnerType.APPR)
    DisplayRoute(routeFPWpts, mTransitionOverlay, GMap1, mTransitionColors(0), 4, Brushes.DarkBlue, True, True)
    Dim ucWpt As ucWpt = Nothing
    If bListAllWpts Then
      ' Rows come from pairs (n-1, n) with n below Count - 1. A pair whose identifiers match, or
      ' whose positions match, adds no row.
      For n = 1 To routeFPWpts.Count
        If n < routeFPWpts.Count - 1 Then
          If routeFPWpts(n - 1).Identifier <> routeFPWpts(n).Identifier AndAlso
            Not routeFPWpts(n - 1).Position.Matches(routeFPWpts(n).Position) Then
            ' Only an empty table gets a starting row for the previous waypoint, with zero track
            ' and distance. A transition listed before this keeps its own start row.
            If tableRoute.Controls.Count = 0 Then
              ucWpt = New ucWpt With {.Identifier = routeFPWpts(n - 1).Identifier, .Track = 0, .AltitudeConstraintString = 0, .TrackDistance = 0}
              tableRoute.Controls.Add(ucWpt)
            End If

            ' Each row shows the magnetic course and distance from the previous waypoint, using
            ' the airport's MagVar.
            ucWpt = New ucWpt With {.Identifier = routeFPWpts(n).Identifier, .Track = Geo.GetMagneticCourseDegrees(routeFPWpts(n - 1).Position, routeFPWpts(n).Position, Airport.MagVar), .AltitudeConstraintString = routeFPWpts(n).AltitudeConstraintString, .TrackDistance = routeFPWpts(n - 1).DistanceTo(routeFPWpts(n).Position)}
            tableRoute.Controls.Add(ucWpt)
          End If
        End If
      Next
    End If

  End Sub
  Private Sub DisplayTransition(ByVal theTrans As APPRTransition, ByVal drawColor As Color, ByVal isSel As Boolean, ByVal bListAllWpts As Boolean)
    If theTrans Is Nothing Then Exit Sub

    Dim legs = theTrans.TERP_Legs.ToList()
    ' The final approach's first leg is appended, so the drawn transition joins the approach at
    ' its first fix.
    legs.Add(theTrans.FINALApproach.TERP_Legs.First)
    Dim displayFPWpts = AddFPWaypoints(legs.ToList(), FPWptOwnerType.APPR, theTrans.Name, Airport.MagVar, theTrans.FINALApproach)
    Dim displayRoute = CreateFPRoute(displayFPWpts, Airport, theTrans.RunwayName, FPWptOwnerType.APPR)
    modGMapGlobal.DisplayRoute(displayRoute, mTransitionOverlay, GMap1, drawColor, 4, Brushes.DarkBlue, True, True)

    Dim ucWpt As ucWpt = Nothing
    ' Direct-to entries and waypoints without a position are removed only after drawing, so the
    ' map keeps them but the table rows skip them.
    displayRoute.RemoveAll(Function(x) x.Via = sDirectTo OrElse x.Position Is Nothing)
    If bListAllWpts Then
      For n = 1 To displayRoute.Count - 1
        If n < displayRoute.Count Then
          If displayRoute(n - 1).Identifier <> displayRoute(n).Identifier AndAlso
            Not displayRoute(n - 1).Position.Matches(displayRoute(n).Position) Then
            If tableRoute.Controls.Count = 0 Then
              ucWpt = New ucWpt With {.Identifier = displayRoute(n - 1).Identifier, .Track = 0, .AltitudeConstraintString = 0, .TrackDistance = 0}
              tableRoute.Controls.Add(ucWpt)
            End If
            ucWpt = New ucWpt With {.Identifier = displayRoute(n).Identifier, .Track = Geo.GetMagneticCourseDegrees(displayRoute(n - 1).Position, displayRoute(n).Position, Airport.MagVar), .AltitudeConstraintString = displayRoute(n).AltitudeConstraintString, .TrackDistance = displayRoute(n - 1).DistanceTo(displayRoute(n).Position)}
            tableRoute.Controls.Add(ucWpt)
          End If
        End If
      Next
    End If

  End Sub
  Private Function GetFINALApproaches(ByVal rwyName As String) As List(Of String)
    If Airport.FINALApproaches Is Nothing Then Return New List(Of String)
    ' Returns distinct full names for one runway, or an empty list when the airport has no
    ' approach collection.
    Return (From apr As FINALApproach In Airport.FINALApproaches Where apr.RunwayName = rwyName Select apr.FullName Distinct).ToList
  End Function

  Private Function GetFINALApproach(ByVal frwfullName As String) As FINALApproach
    ' Returns Nothing when no approach has this full name. Airport.FINALApproaches must not be
    ' Nothing here.
    Return (From apr As FINALApproach In Airport.FINALApproaches Where apr.FullName = frwfullName).FirstOrDefault
  End Function

  Private Function GetTransitions(ByVal theApproachName As String) As List(Of String)
    Dim lst As New List(Of String)
    If Airport IsNot Nothing Then
      Dim finalAppr = GetFINALApproach(theApproachName)
      If finalAppr IsNot Nothing Then
        ' The order is fixed: "none" first, then vectors to the first leg's fix, then distinct
        ' transition names. The combo handlers rely on indices 0 and 1 meaning these two entries.
        lst.Add(APPR_TRANS_NONE)
        lst.Add(VECTORS_TO_FINAL + finalAppr.TERP_Legs.FirstOrDefault.Identifier)

        lst.AddRange((From trans As APPRTransition In finalAppr.APPRTransitions Select trans.Name Distinct).ToList)
      End If
    End If
    Return lst
  End Function


  ''' <summary>
  ''' Points the runway, approach and transition lists at the plan, then draws the plan's transition
  ''' and approach. Nothing happens unless the plan has ActiveWaypoints.
  ''' </summary>
  Private Sub UpdateApproachPlan(ByVal apPlan As ApproachPlan, cu As Boolean)
    If apPlan IsNot Nothing Then
      If apPlan.ActiveWaypoints IsNot Nothing Then
        mTransitionOverlay.Clear()

        SelectedTransition = apPlan.ApproachTransition
        bsRunways.Position = bsRunways.IndexOf(apPlan.RunwayName)
        bsApproaches.DataSource = GetFINALApproaches(apPlan.RunwayName)

        bsApproaches.Position = bsApproaches.IndexOf(apPlan.FullName)
        mCurrentApproachName = bsApproaches.Current
        SelectedFINALApproach = GetFINALApproach(mCurrentApproachName)

        bsTransitions.DataSource = GetTransitions(bsApproaches.Current)
        If apPlan.ApproachTransition IsNot Nothing Then
          cbTransitions.SelectedIndex = bsTransitions.IndexOf(apPlan.ApproachTransition.Name)
        Else
          ' A plan without a transition selects index 0, the "none" entry, when the list is not
          ' empty.
          If cbTransitions.Items.Count > 0 Then
            cbTransitions.SelectedIndex = 0
          End If
        End If

        mCurrentTransName = cbTransitions.SelectedItem

        tableRoute.Controls.Clear()
        DisplayTransition(SelectedTransition, mTransitionColors(bsTransitions.Position + 1), True, True)
        DisplayApproach(SelectedFINALApproach, True, True)

      End If
    End If
  End Sub

  Private Sub UpdateMapIAPs(ByVal theApproachName As String)
    ' An empty name clears both lists and the selected plan and shows only the runway's extended
    ' centerline.
    If String.IsNullOrEmpty(theApproachName) Then
      mTransitionOverlay.Clear()
      mCenterlineOverlay.Clear()
      DisplayExtendedCenterline(Airport.GetRunway(SelectedRunwayName), mTransitionOverlay, GMap1)
      bsApproaches.DataSource = Nothing
      bsTransitions.DataSource = Nothing
      SelectedApproachPlan = Nothing
      SelectedTransition = Nothing
    Else
      mCurrentApproachName = theApproachName
      If bsApproaches.Count > 0 Then
        bsApproaches.Position = bsApproaches.IndexOf(mCurrentApproachName)
        ' Under mono a new list raises cbTransitions.SelectedIndexChanged, whose "None" case calls
        ' back here: mLoading keeps that handler out while the list is replaced.
        mLoading = True
        bsTransitions.DataSource = GetTransitions(mCurrentApproachName)
        mLoading = False
        SelectedFINALApproach = GetFINALApproach(mCurrentApproachName)
        If SelectedFINALApproach IsNot Nothing Then
          DisplayExtendedCenterline(Airport.GetRunway(SelectedRunwayName), mTransitionOverlay, GMap1)
          DisplayApproach(SelectedFINALApproach, False, False)
          ' Every transition of the approach is drawn. Transition n uses colour n + 1, so colour 0
          ' stays reserved for the final approach.
          For n = 0 To SelectedFINALApproach.Transitions.Count - 1
            DisplayTransition(SelectedFINALApproach.Transitions(n), mTransitionColors(n + 1), False, False)
          Next
        End If
      End If
    End If
  End Sub

  Private Sub UpdateMapRunways(ByVal theRunwayName As String)
    If Not String.IsNullOrEmpty(theRunwayName) Then
      SelectedRunwayName = theRunwayName
      ' With forced arrival runway on, the shown runway becomes the user's arrival runway.
      ' Otherwise any earlier forced choice is dropped.
      If gForceArrRwy Then
        Airport.UserSelectedArrRwy = Airport.GetRunway(theRunwayName)
      Else
        Airport.UserSelectedArrRwy = Nothing
      End If
      bsApproaches.DataSource = GetFINALApproaches(theRunwayName)
      bsRunways.Position = bsRunways.IndexOf(theRunwayName)

      If bsApproaches.Count > 0 Then
        Dim prefApproach As FINALApproach = Airport.GetPreferredFINALAppr(SelectedRunwayName, Nothing)
        If prefApproach IsNot Nothing Then
          lblRecommendedApproach.Text = prefApproach.FullName
        Else
          lblRecommendedApproach.Text = "No Rec IAP"
        End If
        If bsApproaches.Count > 0 Then
          ' Falls back to the first approach, then moves to the preferred approach when there is
          ' one.
          bsApproaches.Position = 0
          If prefApproach IsNot Nothing Then
            bsApproaches.Position = bsApproaches.IndexOf(prefApproach.FullName)
          End If
        End If
        UpdateMapIAPs(bsApproaches.Current)
      Else
        lblRecommendedApproach.Text = "No Rec IAP"
        UpdateMapIAPs("")
        bsTransitions.Position = 0
      End If

    End If
  End Sub


  Private mSelApp As ApproachPlan
  Public Property SelectedApproachPlan() As ApproachPlan
    Get
      Return mSelApp
    End Get
    Set(ByVal value As ApproachPlan)
      mSelApp = value
      If value IsNot Nothing AndAlso Airport IsNot Nothing Then
        ' Outside loading, a plan with a runway moves the runway and approach lists to it. A
        ' Nothing plan clears the approach selection (-1), but only while the form is shown.
        If Not mLoading AndAlso value IsNot Nothing Then
          If value.Runway IsNot Nothing Then
            Dim theTrans As APPRTransition = value.ApproachTransition
            bsRunways.Position = bsRunways.IndexOf(value.Runway.Name)
            bsApproaches.Position = bsApproaches.IndexOf(value.FullName)
            SelectedTransition = theTrans
          End If
        End If
      Else
        If Me.Visible Then
          bsApproaches.Position = -1
        End If
      End If
    End Set
  End Property

  Private mSelTrans As APPRTransition
  Public Property SelectedTransition() As APPRTransition
    Get
      Return mSelTrans
    End Get
    Set(ByVal value As APPRTransition)
      mSelTrans = value
      If Not mLoading AndAlso value IsNot Nothing Then
        If Airport IsNot Nothing Then
          ' The transition value's Identifier is looked up among the transition name strings. A
          ' Nothing value, or any call while loading, returns to the "none" entry when the form is
          ' shown.
          bsTransitions.Position = bsTransitions.IndexOf(value.Identifier)
        End If
      Else
        If Airport IsNot Nothing Then
          If Me.Visible Then
            bsTransitions.Position = 0
          End If
        End If
      End If
    End Set
  End Property


  Private Sub chkForceArrRwy_CheckedChanged(sender As Object, e As EventArgs) Handles chkForceArrRwy.CheckedChanged
    ' With no airport loaded, toggling the box changes nothing. Otherwise the global flag is saved
    ' under "gCalcArrRwy", Set Runway is shown or hidden, and unchecking drops the user's runway.
    If Airport IsNot Nothing Then
      gForceArrRwy = chkForceArrRwy.Checked
      gAppDataMgr.SetBooleanValue("gCalcArrRwy", gForceArrRwy, True)
      If gForceArrRwy Then
        btnSetRwy.Visible = True
      Else
        btnSetRwy.Visible = False
        Airport.UserSelectedArrRwy = Nothing
      End If
    End If
  End Sub

  Private Sub frmApprs_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
    If Me.Visible Then
      ' Syncs the box with the global flag on each show. If the two differ, this raises
      ' CheckedChanged, which saves the same value again.
      chkForceArrRwy.Checked = gForceArrRwy
    End If
  End Sub
End Class
