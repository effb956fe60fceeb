' Chooses the runways an airport uses for IFR and VFR arrivals and departures, and the runway for
' ILS approaches, and exposes the airport's runways, procedures and taxi data as new lists for
' data binding. The departure setters take their runway from the first source that yields one: a
' forced request, then the pilot's selected runway when a global force flag is set, then the
' simulator's active runway, then wind-based and longest-runway fallbacks. The results are stored
' in mActiveApproachRunway and mActiveDepartureRunway. The two Active getters recompute a cached
' runway when it is empty or when its heading and the other cached heading differ by more than 5
' degrees by Geo.TurnToBearingDegrees. The longest-runway fallbacks read ArrivalRunways and
' DepartureRunways, so SetActiveRunways must fill those lists first.
Imports System.ComponentModel
Imports GMap.NET

Partial Public Class Airport

    ''' <summary>
    ''' Written only by SetActiveILSRunway and returned by ActiveILSRunway, so its value is as fresh
    ''' as the last read of that property.
    ''' </summary>
    Private ActiveILSApproachRunway As Runway
    ''' <summary>
    ''' Caches behind ActiveArrivalRunway and ActiveDepartureRunway; each getter reads both to
    ''' decide whether its own cached runway must be recomputed.
    ''' </summary>
    Private mActiveApproachRunway As Runway
    Private mActiveDepartureRunway As Runway
    Private mArrivalRunways As List(Of Runway)
    Private mDepartureRunways As List(Of Runway)

#Region "Database Model"
    'Collections Bindable de type Liste
    <Bindable(True)>
    Public ReadOnly Property Rwys As List(Of Runway)
        Get
            ' ToList builds a new list on each read, so a bound control gets a snapshot, and
            ' adding to it leaves Runways unchanged.
            Return Runways.ToList
        End Get
    End Property
    <Bindable(True)>
    Public ReadOnly Property SIDList As List(Of SID)
        Get
            Return SIDs.ToList
        End Get
    End Property
    <Bindable(True)>
    Public ReadOnly Property STARList As List(Of STAR)
        Get
            Return STARs.ToList
        End Get
    End Property

    Public ReadOnly Property TaxiPathList As List(Of TaxiPath)
        Get
            Return TaxiPaths.ToList
        End Get
    End Property
    Public ReadOnly Property TaxiPointList As List(Of TaxiPoint)
        Get
            Return TaxiPoints.ToList
        End Get
    End Property
    <Bindable(True)>
    Public ReadOnly Property FNLApproaches As List(Of FINALApproach)
        Get
            ' Sorted by Name so that bound lists show approaches alphabetically; the other lists
            ' keep the source order.
            Return FINALApproaches.OrderBy(Function(a) a.Name).ToList()
        End Get
    End Property
#End Region
#Region "non modèle"
    ''' <summary>
    ''' XmlIgnore keeps this flag out of the XML form of the airport.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Property UseILSActiveRunway As Boolean

    Public Property IFRArrivalRunway As Runway
    Public Property IFRDepartureRunway As Runway
    Public Property VFRArrivalRunway As Runway
    Public Property VFRDepartureRunway As Runway

    ''' <summary>
    ''' Uses only the list passed in, not the airport's own runways, so GetIFRArrivalRunway can pass
    ''' a wind-filtered list. With open lengths 2500 and 3200 the ordering puts 3200 last, and that
    ''' runway is returned.
    ''' </summary>
    Public Function GetPreferredIFRArrivalRunway(Rwys As List(Of Runway)) As Runway

        Dim iLoop As Integer = 0
        While iLoop < 10

            Dim lst = Rwys.Where(Function(a) Not a.IsClosed).Select(Of Runway)(Function(a) a).ToList
            ' With two or more open runways the longest by Length is returned. With none open the
            ' result is Nothing.
            If lst.Count > 1 Then
                Return lst.OrderBy(Function(a) a.Length).Select(Of Runway)(Function(a) a).LastOrDefault

            ElseIf lst.Count = 1 Then
                Return lst(0)
            End If
            iLoop += 1
        End While

        Return Nothing
    End Function
    ''' <summary>
    ''' A requested runway is used only when ForceRequest is true; otherwise the choice falls
    ''' through the flight plan, pilot, simulator and fallback steps below.
    ''' </summary>
    Public Sub SetIFRDepartureRunway(Optional RequestedRwy As Runway = Nothing, Optional ForceRequest As Boolean = False)
        ' Cleared first so that the check further down can tell whether any source has set a
        ' runway.
        IFRDepartureRunway = Nothing
        If RequestedRwy IsNot Nothing Then
            If ForceRequest Then
                IFRDepartureRunway = RequestedRwy
                ActiveDepartureRunway = IFRDepartureRunway
                Exit Sub
            End If
        End If

        If gGPSFlightPlan IsNot Nothing AndAlso gGPSFlightPlan.ActiveSIDPlan IsNot Nothing Then
            ' The active SID's runway replaces UserSelectedDepRwy, so the SID runway then counts
            ' as the pilot's choice in this method and in the ActiveDepartureRunway getter.
            UserSelectedDepRwy = GetRunway(gGPSFlightPlan.ActiveSIDPlan.RunwayName)
        End If

        If UserSelectedDepRwy IsNot Nothing Then
            If gForceDepRwy OrElse gForcePilotRunwaySelect Then
                IFRDepartureRunway = UserSelectedDepRwy
                ActiveDepartureRunway = UserSelectedDepRwy
                Exit Sub
            End If
        End If

        'sim match
        If gSim IsNot Nothing Then
            If gForcePilotRunwaySelect = False Then
                If gMatchSIMRwy Then
                    ' The simulator runway is consulted only when runway matching is on and pilot
                    ' selection is not forced. An empty name leaves the runway as Nothing so that
                    ' the fallbacks run.
                    Dim RwyName = gSim.GetSIMActiveRunwayName(ICAO_Code, True)
                    If Not String.IsNullOrEmpty(RwyName) Then
                        IFRDepartureRunway = GetRunway(RwyName)
                    End If
                End If
            End If

        End If

        If IFRDepartureRunway Is Nothing Then
            ' GetIFRDepartureRunway also writes IFRDepartureRunway itself. The longest departure
            ' runway is used only when the wind-based list gives nothing.
            Dim Rwy = GetIFRDepartureRunway()
            If Rwy Is Nothing Then
                Rwy = GetDepartureRunway()
            End If
            IFRDepartureRunway = Rwy
        End If
        ' The setter stores straight into mActiveDepartureRunway, so the next getter read keeps
        ' this runway unless it is Nothing or more than 5 degrees off the cached arrival heading.
        ActiveDepartureRunway = IFRDepartureRunway
    End Sub
    Public Function GetIFRArrivalRunway() As Runway
        Dim WX As METAR = CurrentWeather
        Dim Rwys As List(Of Runway)
        If WX IsNot Nothing Then
            ' Missing weather is treated as wind 0 from 0, the same input as calm.
            Rwys = GetActiveIFRArrivalRunways(WX.WindSpeedKts, WX.WindDirection).ToList
        Else
            Rwys = GetActiveIFRArrivalRunways(0, 0).ToList
        End If
        If Rwys.Count = 0 Then
            Return Nothing
        Else
            Return GetPreferredIFRArrivalRunway(Rwys)
        End If

    End Function
    ''' <summary>
    ''' Refills the arrival list through SetActiveRunways(False) only when it is empty, then returns
    ''' the longest runway, or Nothing if the list is still empty.
    ''' </summary>
    Public Function GetArrivalRunway() As Runway
        If Me.ArrivalRunways Is Nothing OrElse Me.ArrivalRunways.Count = 0 Then
            Me.SetActiveRunways(False)
        End If

        Return Me.ArrivalRunways.OrderBy(Function(a) a.Length).LastOrDefault()

    End Function
    Public Function GetIFRDepartureRunway() As Runway
        Dim WX As METAR = CurrentWeather
        If WX IsNot Nothing Then
            ' Takes the first runway of the wind-based list and, as a side effect, overwrites
            ' IFRDepartureRunway.
            Me.IFRDepartureRunway = Me.GetActiveIFRDepartureRunways(WX.WindSpeedKts, WX.WindDirection).FirstOrDefault
        Else
            Me.IFRDepartureRunway = Me.GetActiveIFRDepartureRunways(0, 0).FirstOrDefault
        End If
        Return Me.IFRDepartureRunway
    End Function
    Public Function GetDepartureRunway() As Runway
        ' SetActiveRunways runs on every call, so the departure list is rebuilt each time before
        ' the longest runway is taken.
        Me.SetActiveRunways(False)
        Return DepartureRunways.OrderBy(Function(a) a.Length).LastOrDefault()
    End Function

    Public Function RunwaysOrderedByDistanceToGates() As List(Of Runway)
        Dim GateTarget As GeoPoint = Nothing
        If GateList.Count > 0 Then
            ' The target is the plain mean of gate latitudes and longitudes; gates at latitudes 10
            ' and 12 give 11. With no gates the airport Position is used.
            Dim GateLat = GateList.Average(Function(a) a.Position.Lat)
            Dim GateLong = GateList.Average(Function(a) a.Position.Long)
            GateTarget = New GeoPoint(GateLat, GateLong)
        Else
            GateTarget = Position
        End If

        Return Runways.OrderBy(Function(a) Geo.GeoDistanceMeters(a.Position, GateTarget)).ToList
    End Function

    Public Function RunwaysOrderedByDistanceToGARamp() As List(Of Runway)

        ' Only small gate parking points count as the GA ramp; the mean of their positions is used
        ' as below.
        Dim GAR As List(Of TaxiPoint) = TaxiPoints.Where(Function(b) b.ParkType = ParkingAreaType.Gate_Small).Select(Function(b) b).ToList

        Dim GARTarget As GeoPoint = Nothing

        If GAR.Count > 0 Then
            Dim GarLat = GAR.Average(Function(a) a.Position.Lat)
            Dim GarLong = GAR.Average(Function(a) a.Position.Long)
            GARTarget = New GeoPoint(GarLat, GarLong)
        Else
            GARTarget = Position
        End If


        Return Runways.OrderBy(Function(a) Geo.GeoDistanceMeters(a.Position, GARTarget)).ToList
    End Function
    ''' <summary>
    ''' Follows the same order as SetIFRDepartureRunway but has no SID step and no wind-based step;
    ''' the last fallback is the longest departure runway.
    ''' </summary>
    Public Sub SetVFRDepartureRunway(Optional RequestedRwy As Runway = Nothing, Optional ForceRequest As Boolean = False)
        VFRDepartureRunway = Nothing
        ' Clearing the active runway here means an early exit leaves no stale runway in the cache.
        ActiveDepartureRunway = Nothing

        If RequestedRwy IsNot Nothing Then
            If ForceRequest Then
                VFRDepartureRunway = RequestedRwy
                ActiveDepartureRunway = RequestedRwy
                Exit Sub
            End If
        End If
        'forcerwy is selected
        If UserSelectedDepRwy IsNot Nothing Then
            If gForceDepRwy OrElse gForcePilotRunwaySelect Then
                VFRDepartureRunway = UserSelectedDepRwy
                ActiveDepartureRunway = UserSelectedDepRwy
                Exit Sub
            End If
        End If

        'sim match
        If gSim IsNot Nothing Then
            If gForcePilotRunwaySelect = False Then
                If gMatchSIMRwy Then
                    Dim RwyName = gSim.GetSIMActiveRunwayName(ICAO_Code, True)
                    If Not String.IsNullOrEmpty(RwyName) Then
                        VFRDepartureRunway = GetRunway(RwyName)
                    End If
                End If
            End If
        End If
        If VFRDepartureRunway Is Nothing Then
            VFRDepartureRunway = GetDepartureRunway()
        End If
        ActiveDepartureRunway = VFRDepartureRunway
    End Sub
    Public ReadOnly Property ActiveILSRunway As Runway
        Get
            Dim WX As METAR = CurrentWeather
            If WX IsNot Nothing Then
                ' Each read runs the selection again with the current weather, so the result can
                ' change between reads as the wind changes.
                SetActiveILSRunway(WX.WindSpeedKts, WX.WindDirection)
            Else
                SetActiveILSRunway(0, 0)
            End If

            Return ActiveILSApproachRunway
        End Get
    End Property
    <Xml.Serialization.XmlIgnore>
    Public ReadOnly Property WindAngleToRunway(Rwy As Runway) As Single
        Get
            Dim WX As METAR = CurrentWeather
            If WX Is Nothing Then
                Return 0.0F
            End If
            ' The difference is folded only above 180, so the result can be negative: heading 350
            ' with wind from 10 gives 340, which becomes -20. Without weather the angle is 0.
            Dim dif As Single = Math.Abs(Rwy.Heading.Value - WX.WindDirection)
            If (dif) > 180 Then
                dif -= 360
            ElseIf dif < 0 Then
                dif += 360
            End If
            Return dif
        End Get
    End Property
    ''' <summary>
    ''' No runways or no open runways give Nothing, and one open runway is used whatever the wind.
    ''' With wind, only runways within 90 degrees of it qualify; in calm the open runway with the
    ''' highest heading is taken.
    ''' </summary>
    Private Sub SetActiveILSRunway(ByVal AptWindSpd As Integer, ByVal AptWindDir As Integer)
        If Me.Runways.Count = 0 Then
            Me.ActiveILSApproachRunway = Nothing
            Exit Sub
        End If

        Dim vRunways = (From a In Me.Runways Where Not a.IsClosed Select a)
        If vRunways.Count = 0 Then
            Me.ActiveILSApproachRunway = Nothing
            Exit Sub
        End If

        If vRunways.Count = 1 Then
            Me.ActiveILSApproachRunway = vRunways.ElementAtOrDefault(0)
            Exit Sub
        End If


        If AptWindSpd > 0 Then
            Dim rwys As New List(Of Runway)
            Dim Head As Runway

            ' The baseline is the first open runway and its difference without wrapping. For
            ' heading 350 and wind 10 it starts at 340, so the same runway, wrapped to 20,
            ' replaces it in the loop.
            Head = vRunways.ElementAtOrDefault(0) 'init fix
            Dim dif As Single = Math.Abs(Head.Heading.Value - AptWindDir)

            For Each Rwy In vRunways
                ' Wrapped into -180..180 so that headings either side of north compare by their
                ' shortest turn.
                Dim dif2 As Single = Rwy.Heading - AptWindDir
                If dif2 > 180 Then
                    dif2 -= 360
                ElseIf dif2 < -180 Then
                    dif2 += 360
                End If

                ' The heading difference is wrapped around 360. Heading 350 with wind from 10
                ' gives -20, so that runway is kept.
                If Math.Abs(dif2) < 90 Then 'is in the possible runway, the rnw heading is less than 90°
                    rwys.Add(Rwy)

                    If Math.Abs(dif2) < dif Then 'and the best seams it's this one
                        dif = Math.Abs(dif2)
                        Head = Rwy
                    End If

                End If

            Next
            If rwys.Count > 1 Then
                ' Among the runways that pass, the one closest to the wind wins.
                Me.ActiveILSApproachRunway = Head

            ElseIf rwys.Count = 1 Then
                Me.ActiveILSApproachRunway = rwys.Item(0)
            Else
                ' No open runway within 90 degrees of the wind leaves the ILS runway as Nothing.
                Me.ActiveILSApproachRunway = Nothing
            End If
        Else
            ' Calm or zero wind picks by heading alone, so the highest numeric heading wins.
            Me.ActiveILSApproachRunway = vRunways.OrderBy(Function(a) a.Heading).LastOrDefault()
        End If
    End Sub

    Public Property ActiveArrivalRunway As Runway
        Get
            ' The cache is recomputed when it is empty or when it turns by more than 5 degrees
            ' from the cached departure runway.
            If (mActiveApproachRunway Is Nothing OrElse (mActiveApproachRunway IsNot Nothing AndAlso mActiveDepartureRunway IsNot Nothing AndAlso Geo.TurnToBearingDegrees(mActiveApproachRunway.Heading, mActiveDepartureRunway.Heading) > 5)) Then

                If gGPSFlightPlan IsNot Nothing Then
                    ' Only SimBrief plans take the runway from the approach, then the STAR, then
                    ' the wind-based choice, then the longest arrival runway. Other plan types go
                    ' straight to the longest arrival runway.
                    If gGPSFlightPlan.Type = FLIGHTPLANTYPES.INTERNAL_SIMBRIEF Then
                        If gGPSFlightPlan.ActiveApproachPlan IsNot Nothing Then
                            mActiveApproachRunway = gGPSFlightPlan.ActiveApproachPlan.Runway

                        ElseIf gGPSFlightPlan.ActiveSTARPlan IsNot Nothing Then
                            mActiveApproachRunway = gGPSFlightPlan.ActiveSTARPlan.Runway
                        Else
                            mActiveApproachRunway = GetIFRArrivalRunway()
                            If mActiveApproachRunway Is Nothing Then
                                mActiveApproachRunway = GetArrivalRunway()
                            End If
                        End If
                    Else
                        mActiveApproachRunway = GetArrivalRunway()
                    End If
                Else
                    ' Without a flight plan only the wind-based choice is used, so the result can
                    ' be Nothing.
                    mActiveApproachRunway = GetIFRArrivalRunway()

                End If


            End If
            Return mActiveApproachRunway
        End Get
        Set(value As Runway)
            ' A set value stays only while it is within 5 degrees of the cached departure runway;
            ' otherwise the next read replaces it.
            mActiveApproachRunway = value
        End Set
    End Property
    Public Property ActiveDepartureRunway As Runway
        Get
            If (mActiveDepartureRunway Is Nothing OrElse (mActiveDepartureRunway IsNot Nothing AndAlso mActiveApproachRunway IsNot Nothing AndAlso Geo.TurnToBearingDegrees(mActiveApproachRunway.Heading, mActiveDepartureRunway.Heading) > 5)) Then

                ' The pilot's runway is kept when gForceDepRwy or gForcePilotRunwaySelect is set,
                ' as SetIFRDepartureRunway and SetVFRDepartureRunway choose it.
                If UserSelectedDepRwy IsNot Nothing AndAlso (gForceDepRwy OrElse gForcePilotRunwaySelect) Then
                    mActiveDepartureRunway = UserSelectedDepRwy
                Else
                    ' Otherwise the longest departure runway is taken, which also rebuilds the
                    ' departure list.
                    mActiveDepartureRunway = GetDepartureRunway()
                End If
            End If
            Return mActiveDepartureRunway
        End Get
        Set(value As Runway)
            mActiveDepartureRunway = value
        End Set
    End Property

    Public ReadOnly Property ArrivalRunways As List(Of Runway)
        Get
            ' Returns mLandingRunways itself rather than a copy, so callers see the list exactly
            ' as SetActiveRunways last filled it.
            Return mLandingRunways
        End Get
    End Property
    Public ReadOnly Property DepartureRunways As List(Of Runway)
        Get
            Return mTakeoffRunways
        End Get
    End Property

#End Region

End Class
