' Holds a flight plan's state: the route and its waypoint lists, the departure and destination
' airports with their ICAO codes, the active SID, STAR and approach plans, and climb and descent
' bookkeeping. Airport objects are XmlIgnore'd while their ICAO code properties serialize, so a
' deserialized plan keeps the codes even without airport objects. Setting ActiveSIDPlan
' initializes a short SID against DepartureAirport and then, unless CloningFlightPlan is set,
' rebuilds the route, updates the last SID at-or-below waypoint and raises FltPlanChanged. The
' last-constrained-waypoint properties cache their results in private fields and feed
' PastLastClimbAltRestriction.
Imports System.Xml.Serialization

Partial Public Class FltPlan

    'flight plan change events
    Public Event FltPlnTypeChanged As FltPlnTypeChangedEventHandler
    Public Event DestinationAirportChanged As DestinationAirportChangedEventHandler
    Public Event DepartureAirportChanged As DepartureAirportChangedEventHandler
    Public Event FltPlanChanged As FltPlanChangedEventHandler

    'basic flight plan data
    Public Property Route As List(Of FPWpt) = New List(Of FPWpt)
    ''' <summary>
    ''' Not written to XML, so a deserialized plan gets a fresh Guid from the initializer.
    ''' </summary>
    <XmlIgnore>
    Public Property CloneID() As Guid = Guid.NewGuid
    Public Property RouteType As FPRouteType = FPRouteType.HighAlt

    'departure and destination airport name and info

    <XmlIgnore>
    Public Property DepartureAirport As Airport = Nothing

    Private _DepartureAirportICAOCode As String
    ''' <summary>
    ''' A stored code wins; the airport object is only a fallback used while the stored code is
    ''' empty.
    ''' </summary>
    Public Property DepartureAirportICAOCode As String
        Get
            If Not String.IsNullOrEmpty(_DepartureAirportICAOCode) Then
                ' Stored "kjfk" is returned as "KJFK".
                Return _DepartureAirportICAOCode.ToUpper
            ElseIf DepartureAirport IsNot Nothing Then
                ' Caches the airport's code, so a later change of DepartureAirport does not change
                ' this result until the setter clears the stored code.
                _DepartureAirportICAOCode = DepartureAirport.ICAO_Code.ToUpper
                Return _DepartureAirportICAOCode
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            ' Nothing and "" both store "", which the getter treats as unset and so falls back to
            ' DepartureAirport.
            If Not String.IsNullOrEmpty(value) Then
                _DepartureAirportICAOCode = value.ToUpper
                Return
            End If
            _DepartureAirportICAOCode = ""
        End Set
    End Property

    <XmlIgnore>
    Public Property DestinationAirport As Airport = Nothing

    Private _DestinationAirportICAOCode As String
    ''' <summary>
    ''' Mirrors DepartureAirportICAOCode: stored code first, then DestinationAirport's code, cached
    ''' in upper case, else "".
    ''' </summary>
    Public Property DestinationAirportICAOCode As String
        Get
            If Not String.IsNullOrEmpty(_DestinationAirportICAOCode) Then
                Return _DestinationAirportICAOCode.ToUpper
            ElseIf DestinationAirport IsNot Nothing Then
                _DestinationAirportICAOCode = DestinationAirport.ICAO_Code.ToUpper
                Return _DestinationAirportICAOCode
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            If Not String.IsNullOrEmpty(value) Then
                _DestinationAirportICAOCode = value.ToUpper
                Return
            End If
            _DestinationAirportICAOCode = ""
        End Set
    End Property

    ''' <summary>
    ''' Unlike the XmlIgnore'd active plans, these three properties are written to XML.
    ''' </summary>
    Public Property SerializedSIDPlan As SIDPlan
    Public Property SerializedSTARPlan As STARPlan
    Public Property SerializedApproachPlan As ApproachPlan

    'SID/STAR/APPR



    Public Property TODDescendToWpt As FPWpt
    Public Property ActiveRouteWpts As List(Of FPWpt) = New List(Of FPWpt)
    Public Property EnteredRouteWpts As List(Of FPWpt) = New List(Of FPWpt)

    ''' <summary>
    ''' Sets the SID without rebuilding the route or raising FltPlanChanged, unlike the
    ''' ActiveSIDPlan setter.
    ''' </summary>
    Public Sub SetActiveSIDPlan(SID As SIDPlan)
        CSIDPlan = SID
        If CSIDPlan IsNot Nothing Then
            ' Only a non-null waypoint list with fewer than two entries triggers InitSID; a null
            ' list is left as is.
            If CSIDPlan.ActiveWaypoints IsNot Nothing AndAlso CSIDPlan.ActiveWaypoints.Count < 2 Then
                If DepartureAirport IsNot Nothing Then
                    CSIDPlan.InitSID(DepartureAirport)
                End If
            End If
        End If
    End Sub

    Private CSIDPlan As SIDPlan = Nothing
    ''' <summary>
    ''' Lazily filled by LastSIDAltContrainedWpt and returned from then on while non-null.
    ''' </summary>
    Dim _LastSIDAltContrainedWpt As FPWpt

    Dim _LastEnrouteClimbAltConstrainedWpt As FPWpt

    <XmlIgnore>
    Public Property ActiveSIDPlan As SIDPlan
        Get
            Return CSIDPlan
        End Get
        Set(ByVal value As SIDPlan)
            CSIDPlan = value
            If CSIDPlan IsNot Nothing Then
                If CSIDPlan.ActiveWaypoints IsNot Nothing Then
                    If CSIDPlan.ActiveWaypoints.Count < 2 Then
                        If DepartureAirport IsNot Nothing Then
                            CSIDPlan.InitSID(DepartureAirport)
                        End If
                    End If
                End If
            End If

            ' While a clone is being built the route rebuild, the at-or-below update and the event
            ' are all skipped.
            If Not CloningFlightPlan Then
                ' The route is rebuilt before the at-or-below waypoint is updated and before
                ' listeners are notified.
                Call BuildFPRoute(False)
                Call updateLastSIDAtOrBelowWptProperty()

                RaiseEvent FltPlanChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("ActiveSIDPlan"))
                If value IsNot Nothing Then
                    Diagnostics.Trace.WriteLine("Active SID set: " & value.FullName & "/")
                End If
            End If

        End Set
    End Property
    ''' <summary>
    ''' Declared without a type, so it returns Object; e.g. "Name/RunwayName/EnrouteTransitionName",
    ''' or "None".
    ''' </summary>
    Public ReadOnly Property ActiveSIDName
        Get
            If ActiveSIDPlan Is Nothing Then
                Return "None"
            Else
                Return ActiveSIDPlan.Name & "/" & ActiveSIDPlan.RunwayName & "/" & ActiveSIDPlan.EnrouteTransitionName
            End If
        End Get

    End Property

    Public ReadOnly Property ActiveSIDPlanNameFull As String
        Get
            If ActiveSIDPlan Is Nothing Then
                ' With no SID, the active departure runway name is shown instead of "None" when
                ' one exists.
                If DepartureAirport IsNot Nothing Then
                    If DepartureAirport.ActiveDepartureRunway IsNot Nothing Then
                        Return DepartureAirport.ActiveDepartureRunway.Name
                    End If
                End If
                Return "None"
            Else
                Return ActiveSIDPlan.Name & " -> " & ActiveSIDPlan.RunwayName & " -> " & ActiveSIDPlan.EnrouteTransitionName
            End If
        End Get
    End Property

    '--------------------

    Public ReadOnly Property LastSIDAltContrainedWpt() As FPWpt
        Get
            ' A Nothing result is not cached, so the lookup repeats on each call until a waypoint
            ' is found.
            If _LastSIDAltContrainedWpt Is Nothing Then
                If ActiveSIDPlan Is Nothing Then Return Nothing
                Dim WptList As List(Of FPWpt) = ActiveSIDPlan.AtBelowOrBetweenAltitudeConstrainedWaypoints
                If WptList.Count = 0 Then Return Nothing
                ' The last waypoint of the at, below or between constrained list is taken as the
                ' final SID constraint.
                _LastSIDAltContrainedWpt = WptList.LastOrDefault
            End If
            Return _LastSIDAltContrainedWpt
        End Get
    End Property

    Public ReadOnly Property LastEnrouteClimbAltConstrainedWpt() As FPWpt

        Get
            If _LastEnrouteClimbAltConstrainedWpt Is Nothing Then
                If ActiveRouteWpts Is Nothing Then Return Nothing
                If ActiveRouteWpts.Count = 0 Then Return Nothing
                ' When airway restrictions are ignored the result stays Nothing and is recomputed
                ' on the next call.
                If gIgnoreAirwayAltitudeRestrictions Then
                    _LastEnrouteClimbAltConstrainedWpt = Nothing
                Else
                    Dim lastAirwayIdx = ActiveRouteWpts.FindLastIndex(Function(Wpt As FPWpt) Wpt.IsAirway)
                    Dim DestAptIndex = ActiveRouteWpts.FindIndex(Function(Wpt As FPWpt) Wpt.IsDestinationAirport)
                    ' E.g. last airway waypoint at index 5 and destination at 8 gives index 5; a
                    ' missing destination (-1) or an airway only at index 0 gives Nothing.
                    If lastAirwayIdx > 0 AndAlso lastAirwayIdx < DestAptIndex Then
                        _LastEnrouteClimbAltConstrainedWpt = ActiveRouteWpts(lastAirwayIdx)
                    Else
                        _LastEnrouteClimbAltConstrainedWpt = Nothing
                    End If
                End If
            End If
            Return _LastEnrouteClimbAltConstrainedWpt
        End Get

    End Property

    Public ReadOnly Property PastLastClimbAltRestriction As Boolean
        Get
            ' True once the SID constraint is absent or passed, unless an unpassed enroute airway
            ' waypoint blocks it.
            If LastSIDAltContrainedWpt Is Nothing OrElse LastSIDAltContrainedWpt.Passed Then
                If LastEnrouteClimbAltConstrainedWpt IsNot Nothing Then
                    If LastEnrouteClimbAltConstrainedWpt.Passed = False Then
                        ' A Nothing comparison counts as not above; e.g. assigned 24000 with
                        ' altitudes 20000 and Nothing returns False, while a FirstAltitude of
                        ' 28000 falls through to True.
                        If Not (LastEnrouteClimbAltConstrainedWpt.FirstAltitude > gATC.AssignedAltitude).GetValueOrDefault _
                            AndAlso Not (LastEnrouteClimbAltConstrainedWpt.SecondAltitude > gATC.AssignedAltitude).GetValueOrDefault Then
                            Return False
                        End If
                    End If
                End If
                Return True
            Else
                Return False
            End If
        End Get

    End Property

    <XmlIgnore>
    Public Property ActiveWaypoint() As TERP_Leg
    ' Waypoints -----------------------------------

    ' SID/STAR/APPR
    Public Sub SetActiveSTARPlan(STAR As STARPlan)
        ' Writes p_ActiveSTARPlan, and initializes the STAR only when its active waypoint list is
        ' empty, unlike the SID's fewer-than-two rule.
        p_ActiveSTARPlan = STAR
        If p_ActiveSTARPlan IsNot Nothing Then
            If p_ActiveSTARPlan.ActiveWaypoints IsNot Nothing Then
                If p_ActiveSTARPlan.ActiveWaypoints.Count = 0 Then
                    If DestinationAirport IsNot Nothing Then
                        p_ActiveSTARPlan.InitSTAR(DestinationAirport)
                    End If
                End If
            End If
        End If
    End Sub

    Private CSTARPlan As STARPlan = Nothing
    Private cPrevSTARPlan As STARPlan

    Private cActiveApproachPlan As ApproachPlan = Nothing
    Private cActiveApprTrans As APPRTransition

    Private cFltPlnIndex As Integer
    Private cFltPlnCount As Integer
    Private cRouteString As String
    Private cFiledRouteString As String
    Private cRemarks As String
    Private _ToDApproachRoute As List(Of FPWpt)
    Private cAlternateICAOCode As String
    Private cAircraftType As String
    Private cCallSign As String
    ''' <summary>
    ''' Ground speed, cruise altitude, descent rate and climb rate start from global defaults when
    ''' the plan is constructed.
    ''' </summary>
    Private cGroundSpeed As Single = gFPlnGS
    Private cEnrouteTime As TimeSpan
    Private cTotalDistance As Integer
    Private cFuelOnBoard As Single
    Private cTopOfClimbDistance As Integer
    Private cTopOfDescentDistance As Integer
    Private cCruiseAltitude As Integer = gFPCruiseAlt

    ''' <summary>
    ''' The attribute covers only TODWaypoint; the public fields below remain visible to
    ''' XmlSerializer.
    ''' </summary>
    <XmlIgnore>
    Public TODWaypoint As FPWpt
    Public TOCWaypoint As FPWpt
    Public TODTargetAltitude As Integer
    Public FirstClimbAltitude As Integer
    Public StepClimbIncrement As Integer
    Public LastSIDAtOrBelowWpt As FPWpt
    Public LastSIDAltContstrainedWpt As FPWpt
    Public LastSIDWptTargetAlt As Integer
    Private cTODCalculated As Boolean
    Public VectorStartWpt As FPWpt = Nothing
    Public ApprStartWpt As FPWpt = Nothing
    Public VectorStartLeadSeconds As Integer = 0
    Public ApprStartLeadSeconds As Integer = 0
    Private cTODPosition As GeoPoint
    Private cTODDistance As Integer
    Private cTODBearing As Single
    Private cDescentRate As Integer = gFPlnDescentRate
    Private cClimbRate As Integer = gFPlnClimbRate
    Private cFirstWpt As FPWpt
    Private cLastWpt As FPWpt
    Private cFltPlnType As FlightPlanType
    Private cPrevStatus As FlightPlanStatus
    Private cRouteBuilt As Boolean
    Public NextWaypoint As FPWpt
    Private cPreviousWaypoint As FPWpt
    Private cDistanceToNextWpt As Single
    Private cIsModified As Boolean
    Public IsValidated As Boolean
    ''' <summary>
    ''' Read by the ActiveSIDPlan setter to suppress the rebuild and change event while copying a
    ''' plan.
    ''' </summary>
    Public CloningFlightPlan As Boolean
    Public tFltPlnMS As System.IO.MemoryStream
    Private cCurrentAirway As Airway = Nothing
    Private cCurrentAirwayIdx As Integer = 0
    Private cCurrentAirwayDirection As AirwaySegmentDirection
End Class
