' Tracks an aircraft's flight state and GPS state for an ATC simulation and decides when
' controller responses are due. Flight states are mapped to sets of triggers held in
' StateTriggers, and every State change rebuilds ActiveTriggers, resets the per-trigger time
' estimates and clears HandledTriggers. CheckActiveTriggers is polled repeatedly. By reflection it
' calls the public method named "Check" plus each active trigger's enum name. Each such method
' reads shared globals for the aircraft, flight plan and ATC assignments, and calls
' RespondToFlightTrigger on the controller when its condition is met. String markers in
' HandledTriggers (cleared per state) and LongHandledTriggers (kept until Clear) stop many
' responses from repeating, and per-method Boolean flags stop re-entry. Time estimates the checks
' write into mdictTriggerDistance are read back through the default SecondsTo property.
Imports P2A2021.Geo

Public Class P2AStateMachine


    ''' <summary>
    ''' Raised by the State setter before the backing field changes, so a handler that reads State
    ''' gets OldState, and PreviousState has already been set to that same value.
    ''' </summary>
    Public Event StateChanged(OldState As FlightState, NewState As FlightState)
    ''' <summary>
    ''' Raised before mGPSState is updated, in the same way as StateChanged; a GPS state change
    ''' never touches the trigger lists.
    ''' </summary>
    Public Event GPSStateChanged(OldState As GPSState, NewState As GPSState)

    ''' <summary>
    ''' Only Clear touches this list in this class; nothing here reads it.
    ''' </summary>
    Public ConditionFlags As New List(Of String)
    ''' <summary>
    ''' Per-state markers: emptied at the end of every CheckTriggers(newState) rebuild and by Clear,
    ''' so an entry suppresses a response only until the next state change. Some checks also remove
    ''' their own entry to re-arm, such as ClimbAltitude after 30 s or Reached2MileFinal beyond 2.1.
    ''' </summary>
    Public HandledTriggers As New List(Of String)
    ''' <summary>
    ''' Markers that survive state changes; only Clear empties the whole list, though individual
    ''' checks add or remove entries such as DirectToWait, ReachedIAF or ApproachDelayedDescent.
    ''' </summary>
    Public LongHandledTriggers As New List(Of String)
    ''' <summary>
    ''' Names evaluated by CheckDynamicFlightTrigger; emptied by every state change and by Clear.
    ''' </summary>
    Public DynamicFlightTriggers As New List(Of String)
    ''' <summary>
    ''' Records dynamic triggers already responded to; only Clear empties it, so unlike
    ''' DynamicFlightTriggers it persists across state changes.
    ''' </summary>
    Public FiredDynamicFlightTriggers As New List(Of String)

    ''' <summary>
    ''' Set by CheckReachedArrivalSetup from the active or planned STAR, and only while the flight
    ''' is EnRouteIFR; it keeps its last value otherwise.
    ''' </summary>
    Public FirstSTARWpt As FPWpt
    Public WaypointBeforeFirstAPPRWpt As FPWpt
    ''' <summary>
    ''' Set by CheckReachedArrivalSetup to the planned approach's first active waypoint, or to its
    ''' second when the first carries the "App" identifier.
    ''' </summary>
    Dim msFirstApprWpt As FPWpt
    'Tracks relationship between active triggers and distance which can be used to measure time
    Dim mdictTriggerDistance As New Dictionary(Of FlightTrigger, Single)

    ''' <summary>
    ''' Writes the backing field directly, so construction raises no StateChanged event, builds no
    ''' active triggers and saves nothing to gAppDataMgr; triggers are built later, when
    ''' CheckActiveTriggers or a State assignment calls CheckTriggers.
    ''' </summary>
    Public Sub New(InitialState As FlightState)
        mFlightState = InitialState
    End Sub

    ''' <summary>
    ''' Using DistanceTo values and knwon speed, estimates the time to some active triggers
    ''' </summary>
    ''' <param name="Trigger">Flight Trigger</param>
    ''' <returns>Estimated # of seconds to the trigger</returns>
    ''' <remarks>Searches mdictTriggerDistance dictionary to get the distance from a waypoint, then uses current GS to get approx # of sec</remarks>
    Default Public ReadOnly Property SecondsTo(Trigger As FlightTrigger) As Single
        Get
            ' Returns whatever value a Check method last stored for the trigger; no speed
            ' calculation happens here. The stored values come from SecondsToWaypoint,
            ' SecondsToDistanceNM, SecondsToAltitude or a time to destination. A trigger that is
            ' not active in the current state has no entry after a rebuild and reads as
            ' Single.MaxValue, as does an active one whose check has not yet stored anything.
            If mdictTriggerDistance.ContainsKey(Trigger) Then
                Return mdictTriggerDistance(Trigger)
            Else
                Return Single.MaxValue
            End If
        End Get
    End Property


    ''' <summary>
    ''' The constructor argument replaces this initial value.
    ''' </summary>
    Private mFlightState As FlightState = FlightState.Initialized
    Public Property State() As FlightState
        Get
            Return mFlightState
        End Get
        Set(ByVal NewState As FlightState)
            ' Assigning the current state does nothing: triggers are not rebuilt and
            ' HandledTriggers is not cleared, so its markers survive.
            If NewState = mFlightState Then Exit Property
            Dim sMsg As String = "P2AStateMachine.State changed to " & System.Enum.GetName(NewState.GetType, NewState) & " at " & Now.ToShortTimeString
            Trace.WriteLine(sMsg)
            ' Cleared before the event is raised, so dynamic triggers that a StateChanged handler
            ' registers for the new state are kept.
            DynamicFlightTriggers.Clear()
            PreviousState = mFlightState
            RaiseEvent StateChanged(mFlightState, NewState)
            mFlightState = NewState
            ' Runs after the field update, so the new state's triggers replace the list that
            ' CheckActiveTriggers iterates; a Check method that changes State mid-loop therefore
            ' ends that polling pass.
            CheckTriggers(NewState)
            ' Stores the state as its integer enum value, so renumbering FlightState changes what
            ' is saved.
            Call gAppDataMgr.SetValue("FlightState", CStr(CInt(NewState)), True)
        End Set
    End Property

    Public ReadOnly Property StateName() As String
        Get
            ' Enum.GetName returns Nothing for a value that is not a defined FlightState member.
            Return System.Enum.GetName(GetType(FlightState), State)
        End Get
    End Property

    Dim mGPSState As GPSState
    Public Property GPSState() As GPSState
        Get
            Return mGPSState
        End Get
        Set(ByVal NewState As GPSState)
            ' Unlike State, a GPS state change rebuilds no triggers and persists nothing; only
            ' PreviousGPSState and the event record it.
            If NewState = mGPSState Then Exit Property
            PreviousGPSState = mGPSState
            RaiseEvent GPSStateChanged(mGPSState, NewState)
            mGPSState = NewState
        End Set

    End Property

    Dim mPrevFlightState As FlightState
    Public Property PreviousState() As FlightState
        Get
            Return mPrevFlightState
        End Get
        Set(ByVal NewState As FlightState)
            mPrevFlightState = NewState
        End Set
    End Property

    Dim mPrevGPSState As GPSState
    Public Property PreviousGPSState() As GPSState
        Get
            Return mPrevGPSState
        End Get
        Set(ByVal NewState As GPSState)
            mPrevGPSState = NewState
        End Set
    End Property

    Dim mActiveTriggers As New List(Of FlightTrigger)
    ''' <summary>
    ''' The setter swaps the list object. CheckTriggers clears and refills whichever list is
    ''' current, and a For Each already running keeps enumerating the list it started with.
    ''' </summary>
    Public Property ActiveTriggers() As List(Of FlightTrigger)
        Get
            Return mActiveTriggers
        End Get
        Set(ByVal value As List(Of FlightTrigger))
            mActiveTriggers = value
        End Set
    End Property

    Dim mActiveGPSTriggers As New List(Of GPSTrigger)
    Public Property ActiveGPSTriggers() As List(Of GPSTrigger)
        Get
            Return mActiveGPSTriggers
        End Get
        Set(ByVal value As List(Of GPSTrigger))
            mActiveGPSTriggers = value
        End Set
    End Property

    ''' <summary>
    ''' Registry of state-to-trigger pairs, filled only through CheckTriggers(State, Triggers()) and
    ''' never cleared here; registering a pair twice is harmless because the rebuild applies
    ''' Distinct.
    ''' </summary>
    Friend Property StateTriggers As New List(Of StateTrigger)

    ''' <summary>
    ''' Target altitude for the DescendXXX dynamic trigger; zero or less disables that check.
    ''' </summary>
    Public Property DesiredDescendToAltitude As Integer

    Private mstrCurrentTrigger As String
    Dim mdblDistOffTrack As Single
    ''' <summary>
    ''' Re-entry guard for CheckActiveTriggers, released in its Finally.
    ''' </summary>
    Private mblnCheckingTriggers As Boolean
    Private mtimLastChecked As DateTime
    Private mintUpdateCtr As Integer
    ''' <summary>
    ''' State for which ActiveTriggers was last built; CheckActiveTriggers rebuilds when the
    ''' flight's state differs from it.
    ''' </summary>
    Private mstteLastState As FlightState
    ''' <summary>
    ''' True while CheckTriggers rebuilds ActiveTriggers; CheckActiveTriggers skips or stops its
    ''' pass while it is set.
    ''' </summary>
    Private mblnChangingState As Boolean
    ''' <summary>
    ''' Start time and length in seconds of a direct-to pause, set by StartDirectToWait and read by
    ''' CheckDirectToWaitOver.
    ''' </summary>
    Private mtimDirectTo As DateTime
    Private mintDirectToPause As Integer

    ''' <summary>
    ''' Throttle counters for the AI traffic refreshes in IsTakeoffLegClear, IsFinalClear,
    ''' IsLineUpPositionClear and IsRunwayClear. Starting at -1 forces a refresh on the first call.
    ''' After that the count goes 0, 1, 2, and the refresh runs again once it exceeds 1, so it runs
    ''' on calls 1, 4, 7 and so on, with the cached global lists used in between.
    ''' </summary>
    Private mintCheckTakeoffLegCntr = -1
    Private mintCheckFinalCntr = -1
    Private mintCheckLineUpCntr = -1
    Private mintCheckRunwayClrCntr = -1

    ''' <summary>
    ''' Date.MaxValue means the aircraft is not at the takeoff point. The elapsed time from it is
    ''' negative, so the 60-second fallback in CheckRunwayClearForTakeoff cannot fire until
    ''' CheckArrivedAtTakeoffPoint stores Now.
    ''' </summary>
    Public TimeArrivedAtTakeoffPt As DateTime = DateTime.MaxValue
    ''' <summary>
    ''' Runway examined by CheckClearedToCrossRunway; while this is Nothing that check does nothing.
    ''' </summary>
    Public RunwayToCross As Runway
    Public CheckCrossRunwayClearCnt As Integer = 0
    Private msLastDeparture As String
    Private mposLastHoldPt As GeoPoint
    ''' <summary>
    ''' Hold point last reported by CheckArrivedAtCrossRunwayHoldPt; it is compared by reference, so
    ''' the same hold point object is reported only once.
    ''' </summary>
    Public LastRunwayHoldPt As TaxiHoldPoint
    Dim mblnDepartureRunwayReached As Boolean
    Private mposDepRunwayEnd As GeoPoint
    ''' <summary>
    ''' Ground speed and cruise altitude used at the last flight plan revalidation in
    ''' CheckReachedArrivalSetup; a ground speed change of more than 20 kt or a new cruise altitude
    ''' allows another revalidation.
    ''' </summary>
    Private gintMaxGS As Integer
    Private gintMaxAlt As Integer
    Private mdblLastDistToRunway As Double
    ''' <summary>
    ''' Last off-course distance seen by the en-route course checks; CheckOffEnRouteCourse and
    ''' CheckPendingReturnToCourse report again only when the current distance exceeds it.
    ''' </summary>
    Private mintOffCourseDistance = 0
    Public ControllerSetAltitude As Boolean
    ''' <summary>
    ''' Counts CheckOffEnRouteAltitude passes found outside the altitude band; it is reset only when
    ''' a report is made.
    ''' </summary>
    Private mOffAltitudeCnt
    ''' <summary>
    ''' Signed off-course distance from the previous CheckOffApproachCourse evaluation; it is
    ''' compared by absolute value, so a growing deviation can be reported below the one-third leg
    ''' threshold.
    ''' </summary>
    Private mscVectorLegDistance = 0
    ''' <summary>
    ''' Last heading deviation in degrees, shared by CheckOffApproachHeading and
    ''' CheckOffAssignedHeading; each reports only if the current deviation is not smaller than this
    ''' value.
    ''' </summary>
    Private mLastHeadingVar
    ''' <summary>
    ''' Time of the last course or heading report. CheckOffEnRouteCourse, CheckOffApproachCourse,
    ''' CheckOffApproachHeading and CheckPendingReturnToCourse all throttle on it, so a report from
    ''' one of them delays the others.
    ''' </summary>
    Public TimeReportedOffCourse As DateTime
    Dim msFltPlanNextWpt As FPWpt
    ''' <summary>
    ''' Next flight plan waypoint last seen by CheckReachedNextFltPlanWaypoint; after Clear it is
    ''' Nothing, which makes that check's next call only record the current waypoint.
    ''' </summary>
    Dim msLastFltPlanNextWpt As FPWpt
    ''' <summary>
    ''' Next waypoint last reported by CheckReachedNextSTARWaypoint, compared by identifier.
    ''' </summary>
    Private mfwptLastSTARWpt As FPWpt
    ''' <summary>
    ''' Waypoint for which ReachedNextVectoredApproachWaypoint last fired, so the same waypoint is
    ''' not reported twice.
    ''' </summary>
    Private mptReachedNextVectoredApconAlt As FPWpt = Nothing
    ''' <summary>
    ''' Reference position and distance used by CheckReachedApproachDelayedDescent while the
    ''' ApproachDelayedDescent marker is present.
    ''' </summary>
    Public ApproachDescentCalcPos As GeoPoint
    Public ApproachDescentDelayNM As Single
    Public ApproachInitialDescentAltitude As Integer
    ''' <summary>
    ''' Pending manual-termination waypoint shared by CheckReachedDepartureManualTermination and
    ''' CheckReachedArrivalManualTermination. Nothing means it has not been searched for yet. After
    ''' a search finds none, or after a response, it holds a new FPWpt, and both checks exit while
    ''' that waypoint's Identifier is null or empty. Only Clear sets it back to Nothing, so
    ''' whichever check runs first decides what the other one sees.
    ''' </summary>
    Private mfwptPendingDepMT As FPWpt = Nothing

    ''' <summary>
    ''' Decides whether the assigned approach is flown with vectors and stores the answer in
    ''' gApproachIsVectored, except on the early return when no approach can be found.
    ''' </summary>
    Public Function IsVectoredApproach() As Boolean
        Dim bln As Boolean = False
        ' Consumes the runway-change flag; if it was set while the flight is already in
        ' IFRVectoredArrival, the result starts as True.
        If gArrivalRunwayChanging Then
            gArrivalRunwayChanging = False
            If gATCFlt.State.State = FlightState.IFRVectoredArrival Then bln = True
        End If
        ' Falls back to the ATC flight plan's active approach when none is assigned.
        If gATC.AssignedApproach Is Nothing Then
            If gATCFlightPlan.ActiveApproachPlan IsNot Nothing Then
                gATC.AssignedApproach = CType(gATCFlightPlan.ActiveApproachPlan, TERPApproach)
            End If
        End If
        If gATC.AssignedApproach Is Nothing Then Return False

        ' A STAR that ends at the approach's first waypoint, or whose last waypoint is a manual
        ' termination, forces False. It also skips every test below, including the
        ' IFRVectoredArrival state test and the runway-change result.
        If gATC.AssignedSTAR IsNot Nothing Then
            If gATC.AssignedApproach.ActiveWaypoints.First.Identifier = gATC.AssignedSTAR.ActiveWaypoints.Last.Identifier _
            OrElse gATC.AssignedSTAR.ActiveWaypoints.Last.ManualTermination Then
                bln = False
                GoTo SetIFRVectored
            End If
        End If
        'In some rare cases, the first approach transition wpt is already way off course (like with LDDM 26R) and causes ATC to give pilot vectors
        '5/8/2021
        If gATC.AssignedApproach.ApproachTransition Is Nothing AndAlso
            System.Math.Abs(gATC.AssignedApproach.Distance(gATCFlightPlan)) > 70 _
        OrElse (gATC.AssignedApproach.ApproachTransition IsNot Nothing AndAlso {WaypointType.FM_CourseFromFixToManualTermination,
                                                                                WaypointType.HM_HoldATFixToManualTermination,
                                                                                WaypointType.VM_HeadingToManualTransition}.Contains(CType(gATC.AssignedApproach.ApproachTransition.TERP_Legs.Last.Type.Value, WaypointType))) _
        OrElse gATC.AssignedApproach.Type = ApproachType.VisualStraightIn _
        OrElse (Not gAutoLoadRecommendedProcedures AndAlso gGPSFlightPlan.ActiveApproachPlan Is Nothing) _
        OrElse gATCFlt.State.State = FlightState.IFRVectoredArrival Then
            ' AndAlso binds tighter than OrElse, so vectors are chosen in any of these cases:
            ' there is no transition and the approach's Distance from the flight plan exceeds 70
            ' in absolute value; the transition's last leg is an FM, HM or VM manual-termination
            ' type; the approach is visual straight-in; procedures are not auto-loaded and the GPS
            ' plan has no approach; or the flight is already in IFRVectoredArrival.
            bln = True
        End If
SetIFRVectored:
        gApproachIsVectored = bln
        Return bln

    End Function

    ''' <summary>
    ''' Resets the machine for a new flight. The State assignment comes last and goes through the
    ''' setter, so unless the state is already Initialized it raises StateChanged, rebuilds the
    ''' Initialized triggers and persists the value, with the marker lists already empty when
    ''' handlers run.
    ''' </summary>
    Public Sub Clear()
        ConditionFlags.Clear()
        LongHandledTriggers.Clear()
        HandledTriggers.Clear()
        '6/5/2011 - added because dynamic triggers like altitude triggers were not getting called a
        'second time after they were cleared after handled
        DynamicFlightTriggers.Clear()
        FiredDynamicFlightTriggers.Clear()
        ' IsOffApproachCourse is set by CheckOffApproachCourse, and nothing else in this class
        ' resets it.
        IsOffApproachCourse = False
        IsOffEnrouteCourse = False
        ActiveTriggers.Clear()
        ' Re-enables CheckArriveAtDepartureRunway, which does nothing while this is True.
        DepartureRunwayReached = False
        ' Re-arms the half-way latch that the arrival checks wait for; nothing in this class sets
        ' it back to False.
        gPastHalfWayOnOutAndBack = False
        ' Resets the waypoint memories, so the next-waypoint check starts over and the
        ' manual-termination checks search the procedures again.
        msLastFltPlanNextWpt = Nothing
        mfwptPendingDepMT = Nothing
        State = FlightState.Initialized

    End Sub

    ''' <summary>
    ''' Main polling entry point: it rebuilds the active list when needed, then calls each active
    ''' trigger's Check method by name.
    ''' </summary>
    Public Sub CheckActiveTriggers()
        ' A DateTime field starts at its default value, which is what Nothing compares equal to,
        ' so this records only the first call.
        If mtimLastChecked.Equals(Nothing) Then
            mtimLastChecked = Now
            Trace.WriteLine("P2AStateMachine.mtimLastChecked " & Now.ToString)
        End If
        Dim lt As Type = Me.GetType
        ' A pass that is already running, including one re-entered from a Check method, is not
        ' started again.
        If mblnCheckingTriggers Then Exit Sub
        If Not mblnChangingState Then
            ' AndAlso binds tighter than OrElse, so the list is rebuilt when it is empty in any
            ' state past Initialized, or when the flight's state differs from the state of the
            ' last rebuild.
            If ActiveTriggers.Count = 0 AndAlso gATCFlt.State.State > FlightState.Initialized OrElse
                gATCFlt.State.State <> mstteLastState Then
                ' CheckTriggers sets and clears this flag itself, so it is already False when the
                ' call returns.
                mblnChangingState = True 'flag to prevent state change while checking triggers
                CheckTriggers(gATCFlt.State.State)
                mblnChangingState = False
            End If
        End If
            ' Stops if another caller is in the middle of a rebuild.
            If mblnChangingState Then Exit Sub
            mblnCheckingTriggers = True
            Dim strTriggerName As String = ""
            Try
                ' If a Check method changes State, the rebuild clears and refills this list. The
                ' List(Of T) enumerator then throws on its next step, the empty Catch absorbs the
                ' exception, and the rest of this pass is dropped.
                For Each trg As FlightTrigger In ActiveTriggers
                    If mblnChangingState Then Exit For
                    strTriggerName = System.Enum.GetName(GetType(FlightTrigger), trg)
                    mstrCurrentTrigger = strTriggerName
                    ' Only public methods named "Check" plus the enum name are found. A trigger
                    ' with no such method is silently skipped, so renaming either side disables
                    ' the trigger. Methods are invoked with no arguments, and their return values
                    ' are ignored.
                    Dim mi As System.Reflection.MethodInfo = lt.GetMethod("Check" & strTriggerName)
                    If mi IsNot Nothing Then
                        ' An exception thrown inside the invoked method arrives wrapped by
                        ' reflection and is swallowed by the empty Catch, which also ends the pass
                        ' for the remaining triggers.
                        Dim obj As Object = mi.Invoke(Me, Nothing)
                    End If
                Next
            Catch ex As Exception
            Finally
                mblnCheckingTriggers = False
            End Try
    End Sub

    ''' <summary>
    ''' Despite its name, this only registers pairs: each trigger is added to StateTriggers for
    ''' State, and nothing becomes active until the next rebuild for that state.
    ''' </summary>
    Public Sub CheckTriggers(State As FlightState, Triggers() As FlightTrigger)
        Dim trg As FlightTrigger

        For Each trg In Triggers
            Dim s As New StateTrigger
            s.State = State
            s.Trigger = trg
            StateTriggers.Add(s)
        Next

    End Sub
    ''' <summary>
    ''' Rebuilds ActiveTriggers for newState from StateTriggers with duplicates removed, and resets
    ''' every active trigger's estimate to Single.MaxValue.
    ''' </summary>
    Friend Sub CheckTriggers(newState As FlightState)
        'dont want the triggers to get changed while we're processing them
        mblnChangingState = True 'flag to prevent check of triggers
        mstteLastState = newState
        Dim lstTriggers As IEnumerable(Of FlightTrigger) = (From z In StateTriggers
                            Where z.State = newState
                            Select z.Trigger).ToList().Distinct()
        ActiveTriggers.Clear()
        ' Clearing the dictionary drops the estimates of triggers that are not active in the new
        ' state; CheckReachedArrivalSetup reads its own entry with the indexer and depends on the
        ' entry being present.
        mdictTriggerDistance.Clear()
        If lstTriggers.Count > 0 Then
            ActiveTriggers.AddRange(lstTriggers)
            Dim tr As FlightTrigger
            For Each tr In ActiveTriggers
                mdictTriggerDistance.Add(tr, Single.MaxValue)
            Next
        End If
        mblnChangingState = False

        ' Every state change re-arms all per-state markers, so triggers guarded by HandledTriggers
        ' can fire once more in the new state.
        HandledTriggers.Clear()
    End Sub

    ''' <summary>
    ''' Starts a pause of DirectToPause seconds, marked by DirectToWait in LongHandledTriggers.
    ''' While the marker is present, CheckOffEnRouteCourse, CheckOffApproachCourse,
    ''' CheckOffApproachHeading and CheckOffAssignedHeading do nothing, and the marker outlives
    ''' state changes.
    ''' </summary>
    Public Sub StartDirectToWait(ByVal DirectToPause As Integer)
        LongHandledTriggers.Add("DirectToWait")
        mintDirectToPause = DirectToPause
        mtimDirectTo = Now
    End Sub

    ''' <summary>
    ''' Ends the pause. Once the pause has elapsed, CheckDirectToWaitOver keeps responding on every
    ''' pass until this removes the marker.
    ''' </summary>
    Public Sub StopDirectToWait()
        LongHandledTriggers.Remove("DirectToWait")
        mintDirectToPause = Nothing
        mtimDirectTo = DateTime.MinValue
    End Sub

    Private mtimLastDeparture As Date
    Private mtimLastDynamicCheck As DateTime

    ''' <summary>
    ''' Evaluates the registered dynamic triggers; its name matches
    ''' FlightTrigger.DynamicFlightTrigger, so CheckActiveTriggers runs it when that trigger is
    ''' active. Only DescendXXX is handled.
    ''' </summary>
    Public Sub CheckDynamicFlightTrigger()
        If DynamicFlightTriggers.Count > 0 Then
            For Each sTrigger As String In DynamicFlightTriggers
                If sTrigger = "DescendXXX" Then
                    If DesiredDescendToAltitude > 0 Then
                        If gATC.AssignedAltitude > DesiredDescendToAltitude Then
                            'See if enough time has elapsed for a second call
                            If Now.Subtract(mtimLastDynamicCheck).TotalSeconds > 20 Then
                                ' mtimLastDynamicCheck starts at DateTime.MinValue, so the first
                                ' evaluation passes; later evaluations are at least 20 seconds
                                ' apart.
                                mtimLastDynamicCheck = Now
                                Dim intMinAlt As Integer = gATCFlt.FlightMinAltitude
                                ' AndAlso binds tighter than OrElse, so the not-yet-fired test
                                ' guards only the 3000 ft clause. Example with a desired altitude
                                ' of 8000: a minimum altitude of 6000 fires on every 20-second
                                ' evaluation. A minimum of 9000 with an assigned 13000 leaves a
                                ' 4000 ft gap and fires once. With an assigned 12000 the gap is
                                ' exactly 3000 and nothing fires.
                                If intMinAlt < DesiredDescendToAltitude OrElse gATC.AssignedAltitude - intMinAlt > 3000 AndAlso Not FiredDynamicFlightTriggers.Contains(sTrigger) Then
                                    FiredDynamicFlightTriggers.Add(sTrigger)
                                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.DynamicFlightTrigger)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Acts once per frequency assignment. After gFreqChangeTime seconds the timestamp is cleared
    ''' before the comparison, so the tuned COM frequency is compared with the assigned controller's
    ''' frequency only that one time.
    ''' </summary>
    Public Sub CheckOffAssignedFrequency()
        If gAssignFreqTime IsNot Nothing AndAlso Now.Subtract(gAssignFreqTime.Value).TotalSeconds > gFreqChangeTime Then
            gAssignFreqTime = Nothing
            If gATC IsNot Nothing Then
                If gATC.AssignedATCController IsNot Nothing AndAlso gRadioStack IsNot Nothing AndAlso gATC.AssignedATCController.Freq <> ShortFreq(gRadioStack.ActiveComFrequency) Then
                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.OffAssignedFrequency)
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Responds on every pass once DirectToPause seconds have passed since StartDirectToWait;
    ''' StopDirectToWait ends it.
    ''' </summary>
    Public Sub CheckDirectToWaitOver()
        If LongHandledTriggers.Contains("DirectToWait") Then
            If Now.Subtract(mtimDirectTo).TotalSeconds >= mintDirectToPause Then
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.DirectToWaitOver)
            End If
        End If

    End Sub

    Private mblnNumberOneForDeparture As Boolean
    ''' <summary>
    ''' Announces number one for departure only at the departure runway, with a tower-type
    ''' controller, once the NumberOneForDeparture marker is present and before
    ''' TaxiToDepRunwayNotice exists.
    ''' </summary>
    Public Sub CheckNumberOneForDeparture()
        Try
            If mblnNumberOneForDeparture Then Exit Sub

            mblnNumberOneForDeparture = True
            If gATCFlt.State.LongHandledTriggers.Contains("NumberOneForDeparture") Then
                If State = FlightState.AtDepartureRunway Then
                    If {ATCControllerType.Clr_Gnd_Twr, ATCControllerType.Twr_Dep,
                        ATCControllerType.Clr_Twr, ATCControllerType.Gnd_Twr, ATCControllerType.Tower,
                        ATCControllerType.Info_Twr, ATCControllerType.Twr_Apr, ATCControllerType.Twr_FSS,
                        ATCControllerType.Twr_Uni}.Contains(gATCListener.ATCController.ATC.Type.Value) Then
                        If Not gATCFlt.State.LongHandledTriggers.Contains("TaxiToDepRunwayNotice") Then
                            Dim aitTraffic As List(Of simAIAcft) = GetNearRunwayTraffic(gATC.AssignedRunway)
                            ' Traffic counts as ahead when it is within 90 degrees of the nose and
                            ' its Position value for the runway position or the takeoff position
                            ' is less than the aircraft's own; the response waits until no such
                            ' traffic remains.
                            If (From z In aitTraffic
                                Where gAcft.SizeOfTurn(z.BearingFromAcftMag) < 90 AndAlso
                                    (z.Position(gATC.AssignedRunway.Position) < gAcft(gATC.AssignedRunway.Position) OrElse
                                    z.Position(gATC.AssignedRunway.TakeoffPosition) < gAcft(gATC.AssignedRunway.TakeoffPosition))
                                Select z).Count = 0 Then
                                gATCFlt.State.LongHandledTriggers.Add("TaxiToDepRunwayNotice") 'so this trigger only fires once until the route gets changed
                                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.NumberOneForDeparture)
                            End If
                        End If
                    End If
                End If
            End If


        Catch
        Finally
            ' The guard is released on every path, including the early exit.
            mblnNumberOneForDeparture = False
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the cached takeoff-leg traffic list is empty. The list is refreshed only
    ''' on the throttle schedule, so up to two calls in a row use the previous result.
    ''' </summary>
    Public Function IsTakeoffLegClear(Rwy As Runway) As Boolean
        If mintCheckTakeoffLegCntr > 1 OrElse mintCheckTakeoffLegCntr = -1 Then
            mintCheckTakeoffLegCntr = 0
            UpdateAITrafficOnTakeoffLeg(Rwy)
        Else
            mintCheckTakeoffLegCntr += 1
        End If
        If gAITrafficOnTakeoff.Count = 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Only the first aircraft in the cached final list is timed. Its time to go is Distance /
    ''' GroundSpeed * 3600 seconds, with 140 kt assumed when its ground speed is zero. Example: 5 nm
    ''' at 150 kt gives 120 s, which counts as clear when AITrafficFinalSeparationSeconds times
    ''' TimeFactor is below 120.
    ''' </summary>
    Public Function IsFinalClear(Rwy As Runway, Optional TimeFactor As Decimal = 1) As Boolean
        'should we use some velocity comparison so we don't wait for a fast plane way out to cross the runway?
        If mintCheckFinalCntr > 1 OrElse mintCheckFinalCntr = -1 Then
            mintCheckFinalCntr = 0
            UpdateAITrafficOnFinal(Rwy)
        Else
            mintCheckFinalCntr += 1
        End If
        If gAITrafficOnFinal.Count > 0 Then

            Dim ac As simAIAcft = gAITrafficOnFinal.First()
            Dim Gs As Double = ac.GroundSpeed
            If Gs = 0 Then Gs = 140
            If ac.Distance / Gs * 3600.0 > CDbl(AITrafficFinalSeparationSeconds * TimeFactor) Then
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If

    End Function

    Private mblnCheckingFinal As Boolean
    ''' <summary>
    ''' Reports a clear final on every pass while the controller is tower-type and IsFinalClear
    ''' holds; it stops once FinalClearForTakeoffNotice is in LongHandledTriggers, a marker this
    ''' method does not add.
    ''' </summary>
    Public Sub CheckFinalClearForTakeoff()
        Try
            If mblnCheckingFinal Then Exit Sub
            If LongHandledTriggers.Contains("FinalClearForTakeoffNotice") Then Exit Sub
            mblnCheckingFinal = True
            'there are other controllers who can see final traffic besides Tower, so you can tell them
            'to abort take off
            If {ATCControllerType.Clr_Gnd_Twr, ATCControllerType.Clr_Twr, ATCControllerType.Gnd_Twr, ATCControllerType.Twr_Dep,
                ATCControllerType.Tower, ATCControllerType.Info_Twr, ATCControllerType.Twr_Apr, ATCControllerType.Twr_FSS,
                ATCControllerType.Twr_Uni}.Contains(gATCListener.ATCController.ATC.Type.Value) Then
                If IsFinalClear(gATC.AssignedRunway, 1) Then
                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.FinalClearForTakeoff)
                End If
            End If
        Catch
        Finally
            mblnCheckingFinal = False
        End Try
    End Sub

    ''' <summary>
    ''' Traffic on or over the runway does not block line-up when every such aircraft needs under 30
    ''' degrees of turn toward the opposite runway end and is more than 0.1 from the runway
    ''' position, as read by TurnToPosition and DistanceTo.
    ''' </summary>
    Public Function IsLineUpPositionClear(Rwy As Runway) As Boolean
        If mintCheckLineUpCntr > 1 OrElse mintCheckLineUpCntr = -1 Then
            mintCheckLineUpCntr = 0
            UpdateAITrafficOnRunway(Rwy)
        Else
            mintCheckLineUpCntr += 1
        End If
        If gAITrafficOnOrOverRunway.Count = 0 OrElse gAITrafficOnOrOverRunway.All(Function(z) z.TurnToPosition(Rwy.OppositeRunway.Position) < 30 AndAlso z.DistanceTo(Rwy.Position) > 0.1) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private mblnCheckingLineUpPosition As Boolean
    ''' <summary>
    ''' Declared as a Function with no return value, so it returns Nothing, which the reflection
    ''' caller ignores. Only a clear line-up position produces a response.
    ''' </summary>
    Public Function CheckLineUpPositionClear()
        Try
            If mblnCheckingLineUpPosition Then Exit Function
            mblnCheckingLineUpPosition = True
            If gATCListener.ATCController.ControllerIsTower Then
                Select Case IsLineUpPositionClear(gATC.AssignedRunway)
                    Case True
                        gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.LineUpPositionClear)
                    Case False

                End Select
            End If
        Catch
        Finally
            mblnCheckingLineUpPosition = False
        End Try
    End Function


    Public Function IsRunwayClear(Rwy As Runway, Optional Force As Boolean = False) As Boolean

        ' Force refreshes the runway traffic at once and restarts the throttle count.
        If mintCheckRunwayClrCntr > 1 OrElse mintCheckRunwayClrCntr = -1 OrElse Force Then
            mintCheckRunwayClrCntr = 0
            UpdateAITrafficOnRunway(Rwy)
        Else
            mintCheckRunwayClrCntr += 1
        End If
        If gAITrafficOnOrOverRunway.Count = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private mblnCheckingRunwayClear As Boolean
    ''' <summary>
    ''' An Exit Sub inside the Try still runs the Finally, so the guard is always released.
    ''' </summary>
    Public Sub CheckRunwayClearForTakeoff()
        Try
            If mblnCheckingRunwayClear Then Exit Sub
            mblnCheckingRunwayClear = True
            If gATCListener.ATCController.ControllerIsTower Then
                If LongHandledTriggers.Contains("ClearedForTakeoffNotice") Then Exit Sub
                'there are other controllers who can see final traffic besides Tower, so you can tell them
                'to abort take off


                If IsRunwayClear(gATC.AssignedRunway) Then
                    ' The marker is added before responding, so the normal clearance is given only
                    ' once until Clear.
                    LongHandledTriggers.Add("ClearedForTakeoffNotice")
                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.RunwayClearForTakeoff)
                ElseIf gATCFlt.State.State = FlightState.AtTakeoffPoint Then
                    '6/11/2014 Added because SimAuthor Runways have no OffsetDistances, so there is no "NearFinalPosition". This would
                    'never allow the aircraft to get cleared for takeoff from MyPosition() being 0. e.g. klsv runway 25L
                    If Now.Subtract(TimeArrivedAtTakeoffPt).TotalSeconds > 60 Then
                        Trace.WriteLine("Setting Runway clear for takeoff because traffic idenified on SimAcft.AITrafficXXX is not really list on or overhead")
                        ' Resetting the time to Date.MaxValue makes this fallback fire once per
                        ' arrival, more than 60 s after CheckArrivedAtTakeoffPoint stamped it; the
                        ' fallback adds no marker.
                        TimeArrivedAtTakeoffPt = Date.MaxValue
                        gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.RunwayClearForTakeoff)
                    End If
                End If
            End If
        Catch
        Finally
            mblnCheckingRunwayClear = False
        End Try
    End Sub

    ''' <summary>
    ''' Responds on every pass while the aircraft is off the assigned runway, unless HandledTriggers
    ''' already holds ClearedAcross.
    ''' </summary>
    Public Sub CheckClearOfActiveRunway()
        If gAcft Is Nothing Then Exit Sub
        If gATC Is Nothing OrElse gATC.AssignedRunway Is Nothing Then Exit Sub
        If Not HandledTriggers.Contains(ClearedAcross) Then
            If Not gAcft.OnRunway(gATC.AssignedRunway) Then
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ClearOfActiveRunway)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Final counts as clear when there is no final traffic or the first aircraft is more than 2.0
    ''' from the runway position. The method then waits synchronously on Wait(2000), blocking the
    ''' polling thread, refreshes the runway traffic, and responds only if every aircraft there
    ''' needs more than a 90 degree turn to point at this aircraft.
    ''' </summary>
    Public Sub CheckClearedToCrossRunway()
        If RunwayToCross Is Nothing Then Exit Sub
        UpdateAITrafficOnFinal(RunwayToCross)
        If gAITrafficOnFinal.Count = 0 OrElse gAITrafficOnFinal.First.DistanceTo(RunwayToCross.Position) > 2.0 Then
            Wait(2000).GetAwaiter().GetResult()
            UpdateAITrafficOnRunway(RunwayToCross)
            If gAITrafficOnOrOverRunway.Count <> 0 AndAlso Not gAITrafficOnOrOverRunway.All(Function(z) z.TurnToPosition(gAcft.Position) > 90) Then Exit Sub
            gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ClearedToCrossRunway)
        End If
    End Sub

    Dim mblnArrivedRunwayHoldPt As Boolean
    ''' <summary>
    ''' Reports a crossing hold point when within 0.075 of the next hold point and it is not the one
    ''' last reported. It is skipped at the final hold point for the assigned runway (either end),
    ''' so only intermediate runway crossings are announced.
    ''' </summary>
    Public Sub CheckArrivedAtCrossRunwayHoldPt()
        Try
            If mblnArrivedRunwayHoldPt Then Exit Sub
            mblnArrivedRunwayHoldPt = True
            If gAcft.DistanceToNextHoldPoint < 0.075 AndAlso Not Object.ReferenceEquals(LastRunwayHoldPt, gAcft.NextHoldPoint) Then
                'make sure we're not pulling ATC strings when we reach the last holdpt 
                If gAcft.ComingHoldPoints.Count > 1 OrElse (gAcft.NextHoldPoint.Runway.Name <> gATC.AssignedRunway.Name AndAlso gAcft.NextHoldPoint.Runway.OppositeRunway.Name <> gATC.AssignedRunway.Name) Then
                    LastRunwayHoldPt = gAcft.NextHoldPoint
                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ArrivedAtCrossRunwayHoldPt)
                    mblnArrivedRunwayHoldPt = False
                End If
            End If
        Catch
        Finally
            mblnArrivedRunwayHoldPt = False
        End Try
    End Sub

    Public Property DepartureRunwayReached() As Boolean
        Get
            Return mblnDepartureRunwayReached
        End Get
        Set(ByVal AtDepRunway As Boolean)
            mblnDepartureRunwayReached = AtDepRunway
        End Set
    End Property


    Private mblnCheckingArriveDep As Boolean
    ''' <summary>
    ''' Detects arrival at the departure runway through three paths. Each path sets
    ''' DepartureRunwayReached and moves State to AtDepartureRunway, which rebuilds the triggers and
    ''' ends the current polling pass; it then responds.
    ''' </summary>
    Public Sub CheckArriveAtDepartureRunway()
        Try
            If mblnCheckingArriveDep Then Exit Sub
            If DepartureRunwayReached Then Exit Sub

            mblnCheckingArriveDep = True

            ' Path one applies when the next hold point is the last one and the aircraft is near
            ' the runway or its end. Within 0.05 of that hold point it waits. It arrives directly
            ' when within 0.1 of the hold point, near the runway and under 0.25 from the runway
            ' position. Otherwise it still arrives, unless it is near the runway while the last
            ' hold point is more than 0.15 from the runway position.
            If gAcft.ComingHoldPoints.Count > 0 AndAlso Object.ReferenceEquals(gAcft.ComingHoldPoints.Last, gAcft.NextHoldPoint) Then
                If gAcft.NearRunway(gATC.AssignedRunway) OrElse gAcft.NearRunwayEnd(gATC.AssignedRunway) Then
                    If gAcft.DistanceToNextHoldPoint < 0.05 Then GoTo ExitCheckArriveAtDepartureRunway
                    If gAcft.DistanceToNextHoldPoint >= 0.1 OrElse Not gAcft.NearRunway(gATC.AssignedRunway) OrElse gAcft(gATC.AssignedRunway.Position) >= 0.25 Then

                        '8/8/2011  changed from GS to >= 0.2 because you are on the runway when GS = 0
                        If gAcft.NearRunway(gATC.AssignedRunway) AndAlso gAcft.ComingHoldPoints.Last.Position(gATC.AssignedRunway.Position) > 0.15 Then GoTo ExitCheckArriveAtDepartureRunway
                    End If
                    DepartureRunwayReached = True
                    State = FlightState.AtDepartureRunway
                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ArriveAtDepartureRunway)
                    mblnCheckingArriveDep = False
                    GoTo ExitCheckArriveAtDepartureRunway
                End If
            End If


            ' Path two: no hold points are left and the aircraft is under 0.2 from the runway
            ' position.
            If gAcft.ComingHoldPoints.Count = 0 AndAlso gAcft(gATC.AssignedRunway.Position) < 0.2 Then
                DepartureRunwayReached = True
                State = FlightState.AtDepartureRunway
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ArriveAtDepartureRunway)
                mblnCheckingArriveDep = False
                GoTo ExitCheckArriveAtDepartureRunway
            End If

            'in case SimAcft is stuck on Departure runway and not seeing the next HoldingPoint() for some reason
            If gAcft.ComingHoldPoints.Count = 0 AndAlso gAcft.NearRunway(gATC.AssignedRunway) Then
                ' Path three accepts only a stopped aircraft, so it cannot fire while the aircraft
                ' is still moving along the runway.
                If gAcft.GSKts = 0 Then
                    DepartureRunwayReached = True
                    State = FlightState.AtDepartureRunway
                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ArriveAtDepartureRunway)
                    mblnCheckingArriveDep = False
                    GoTo ExitCheckArriveAtDepartureRunway
                End If
            End If

ExitCheckArriveAtDepartureRunway:
        Catch
        Finally
            mblnCheckingArriveDep = False
        End Try

    End Sub

    Dim mposArrivedTakeoffPosition As GeoPoint
    Dim mblnCheckingArrivedTakeoffPoint As Boolean
    ''' <summary>
    ''' Arrival at the takeoff point needs the takeoff position to be near, the heading within 15
    ''' degrees of the runway heading, and a ground speed under 2 kt. It responds on every pass
    ''' while these conditions hold and restamps TimeArrivedAtTakeoffPt each time, so the 60-second
    ''' fallback counts from the latest stamp.
    ''' </summary>
    Public Sub CheckArrivedAtTakeoffPoint()
        Try
            If mblnCheckingArrivedTakeoffPoint Then Exit Sub
            mblnCheckingArrivedTakeoffPoint = True
            If gAcft.NearTakeoffPosition(gATC.AssignedRunway) Then
                If Math.Abs(Geo.TurnToBearingDegrees(gAcft.MagHeading, gATC.AssignedRunway.Heading.Value)) < 15 Then
                    If gAcft.GSKts < 2 Then
                        mposArrivedTakeoffPosition = gATC.AssignedRunway.TakeoffPosition
                        TimeArrivedAtTakeoffPt = Now
                        gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ArrivedAtTakeoffPoint)
                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception
            Trace.WriteLine("P2AStateMachine.CheckArrivedAtTakeOffPoint - " & ex.ToString)
        Finally
            mblnCheckingArrivedTakeoffPoint = False
        End Try

    End Sub

    Private mblnCheckingTowerRadius As Boolean
    Public Property VectoredApproachTODDistance As Single

    ''' <summary>
    ''' Handles the departure tower handoff: it responds once the airborne aircraft is outside
    ''' gTowerRadius of the departure airport or more than 1500 ft above its elevation. While the
    ''' aircraft is still inside and low, it stores the lesser of the seconds to leave the radius
    ''' and the seconds to reach field elevation plus 5000 ft.
    ''' </summary>
    Public Sub CheckReachedTowerRadius()
        Try
            If mblnCheckingTowerRadius Then Exit Sub
            mblnCheckingTowerRadius = True
            If Not HandledTriggers.Contains("TowerRadius") Then
                If gATCFlightPlan IsNot Nothing Then
                    If Not gAcft.OnGround Then
                        Dim sngDist As Double = gAcft.GetDistanceToAirport(gATCFlightPlan.DepartureAirport)
                        If gTowerRadius > sngDist Then
                            'see if airplane climbs above TowerRadius twice, e.g., if flying in circles
                            If gAcft.IndicatedAltitudeMSL < gATCFlightPlan.DepartureAirport.ElevationFt + 1500 Then
                                ' Example: with a 5 nm radius at 2 nm out, 3 nm remain, and
                                ' SecondsToDistanceNM converts that to seconds.
                                Dim sngTmpDist As Single = gAcft.SecondsToDistanceNM(CSng(gTowerRadius - sngDist))
                                Dim sngTmpAlt As Single = gAcft.SecondsToAltitude(CInt(gATCFlightPlan.DepartureAirport.ElevationFt + 5000))
                                mdictTriggerDistance(FlightTrigger.ReachedTowerRadius) = Math.Min(sngTmpAlt, sngTmpDist)
                                Exit Sub
                            End If
                        End If
                        If Not sngDist > gTowerRadius Then
                            If Not gAcft.IndicatedAltitudeMSL > gATCFlightPlan.DepartureAirport.ElevationFt + 1500 Then
                                Exit Sub
                            End If
                        End If

                        mdictTriggerDistance(FlightTrigger.ReachedTowerRadius) = Single.MaxValue

                        gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedTowerRadius)

                    End If
                End If
            Else

                ' Once TowerRadius is handled, the estimate is parked at Single.MaxValue.
                mdictTriggerDistance(FlightTrigger.ReachedTowerRadius) = Single.MaxValue


            End If
        Catch
        Finally
            mblnCheckingTowerRadius = False
        End Try
    End Sub

    Private mblnCheckingDepartureRadius As Boolean
    ''' <summary>
    ''' Responds when beyond gDepartureRadius of the departure airport or above 5000 ft AGL;
    ''' otherwise it stores the seconds needed to cover the remaining distance. It stops once
    ''' DepartureRadius is in LongHandledTriggers.
    ''' </summary>
    Public Sub CheckReachedDepartureRadius()
        Try
            If mblnCheckingDepartureRadius Then Exit Sub
            mblnCheckingDepartureRadius = True
            If LongHandledTriggers.Contains("DepartureRadius") Then Exit Sub
            If gATCFlightPlan IsNot Nothing Then
                Dim sngDist As Double = gAcft.DistanceToDepApt
                If sngDist > gDepartureRadius OrElse gAcft.AGLAltitude > 5000 Then
                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedDepartureRadius)
                    mdictTriggerDistance(FlightTrigger.ReachedDepartureRadius) = Single.MaxValue
                    Exit Sub
                Else
                    mdictTriggerDistance(FlightTrigger.ReachedDepartureRadius) = gAcft.SecondsToDistanceNM(CSng(gDepartureRadius - sngDist))
                End If

            End If
        Catch
        Finally
            mblnCheckingDepartureRadius = False
        End Try
        End Sub

    Private mblnReachedCenterRadius As Boolean
    Private mintCheckCenterCtr
    ''' <summary>
    ''' Evaluates only on every sixth call: the counter climbs to 5 across the skipped calls and is
    ''' zeroed when an evaluation starts. It responds only when gATC.SetATCCenter returns True, and
    ''' it stops for good once ReachedApproachRadius is marked.
    ''' </summary>
    Public Sub CheckReachedCenterRadius()
        If gATCFlt.State.LongHandledTriggers.Contains("ReachedApproachRadius") Then Exit Sub
        If mintCheckCenterCtr < 5 Then
            mintCheckCenterCtr += 1
            Exit Sub
        End If
        If mblnReachedCenterRadius Then Exit Sub
        mintCheckCenterCtr = 0
        Try

            mblnReachedCenterRadius = True
            If gATC.SetATCCenter Then
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedCenterRadius)
            End If
        Catch
        Finally
            mblnReachedCenterRadius = False
        End Try
    End Sub

    Private mblnReachedNextClimbAltitude As Boolean
    Dim mtimReachedNextClimbAltitude As DateTime


    ''' <summary>
    ''' Schedules the next climb step. The guard flag is set on entry and cleared at the single exit
    ''' label, or just before each early Exit Sub.
    ''' </summary>
    Public Sub CheckReachedNextClimbAltitude()
        If {FlightState.TakeoffVFR}.Contains(gATCFlt.State.State) Then
            Exit Sub
        End If

        If Not mblnReachedNextClimbAltitude Then
            mblnReachedNextClimbAltitude = True
            ' Every skip condition jumps to the re-arm section below instead of leaving the
            ' method.
            If LongHandledTriggers.Contains("ReachedNextClimbAltitude") Then GoTo SkipCheckReachedNextClimbAltitude
            If HandledTriggers.Contains("ClimbAltitude") Then GoTo SkipCheckReachedNextClimbAltitude
            If gATCFlightPlan Is Nothing Then GoTo SkipCheckReachedNextClimbAltitude
            If gNextAssignedAltitude = 0 Then GoTo SkipCheckReachedNextClimbAltitude
            mblnReachedNextClimbAltitude = True
            If Not gIgnoreSIDAltitudeRestrictions Then
                ' Unless SID restrictions are ignored, the climb waits while the
                ' PastLastSIDAltRestriction marker is present or the plan has not yet passed its
                ' last climb restriction.
                If gATCFlt.State.LongHandledTriggers.Contains("PastLastSIDAltRestriction") OrElse Not gATCFlightPlan.PastLastClimbAltRestriction Then
                    mblnReachedNextClimbAltitude = False
                    Exit Sub
                End If
            End If

            ' At or above cruise altitude there is no further step, so the trigger is retired for
            ' the rest of the flight.
            If gATC.AssignedAltitude >= gATCFlightPlan.CruiseAltitude Then
                mblnReachedNextClimbAltitude = False
                LongHandledTriggers.Add("ReachedNextClimbAltitude")
                mdictTriggerDistance(FlightTrigger.ReachedNextClimbAltitude) = Single.MaxValue
                Exit Sub
            End If

            Dim nextSec As Single = gAcft.SecondsToAltitude(gNextAssignedAltitude)
            ' The estimate is the time to the next altitude minus the lead time, floored at zero.
            ' Example: 90 s to go with a 60 s lead stores 30 and waits; at 55 s to go it responds.
            mdictTriggerDistance(FlightTrigger.ReachedNextClimbAltitude) = Math.Max(0, nextSec - gAltitudeChangeLeadTimeSec)
            If nextSec < gAltitudeChangeLeadTimeSec Then
                ' ClimbAltitude blocks repeats; the skip section below removes it 30 s after the
                ' response, so the next step can be scheduled.
                gATCFlt.State.HandledTriggers.Add("ClimbAltitude")
                mtimReachedNextClimbAltitude = Now
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedNextClimbAltitude)
            End If
            GoTo ExitCheckReachedNextClimbAltitude

SkipCheckReachedNextClimbAltitude:
            If HandledTriggers.Contains("ClimbAltitude") AndAlso Now.Subtract(mtimReachedNextClimbAltitude).TotalSeconds > 30 Then
                Dim bln As Boolean = HandledTriggers.Remove("ClimbAltitude")

            End If
        End If
ExitCheckReachedNextClimbAltitude:
        mblnReachedNextClimbAltitude = False
    End Sub
    Private gblnCheckingArrivalSetup As Boolean
    Private gintArrivalSetupPathCntr As Integer
    Private gsngDistToArriveSetup As Single

    ''' <summary>
    ''' Works out when the controller's arrival setup call is due, and from time to time revalidates
    ''' both flight plans when the ground speed or cruise altitude has drifted.
    ''' </summary>
    Public Sub CheckReachedArrivalSetup()
        Try
            If gblnCheckingArrivalSetup Then Exit Sub
            If LongHandledTriggers.Contains("ReachedArrivalSetup") Then Exit Sub
            If LongHandledTriggers.Contains("ReachedArrivalPath") Then Exit Sub
            If gATCFlightPlan Is Nothing Then Exit Sub
            gblnCheckingArrivalSetup = True
            ' Revalidation is considered only after more than 30 passes and with the GPS more than
            ' 30 from top of descent. A completed revalidation resets the counter, so at least 31
            ' passes separate two revalidations.
            If gintArrivalSetupPathCntr > 30 AndAlso gGPS.DistanceToTOD > 30 Then
                If gGPS.NextWaypoint IsNot Nothing Then

                    If mdictTriggerDistance(FlightTrigger.ReachedArrivalSetup) > 10 Then
                        If Not gATCFlt.State.HandledTriggers.Contains("ArrivalRecalc") Then
                            If Math.Abs(gintMaxGS - gAcft.GSKts) > 20 OrElse gintMaxAlt <> gATCFlightPlan.CruiseAltitude Then
                                gintMaxGS = gAcft.GSKts
                                gintMaxAlt = gATCFlightPlan.CruiseAltitude
                                gATCFlt.State.HandledTriggers.Add("ArrivalRecalc") 'prevents ReachedArrivalSetup trigger from being reset before we're ready to change GPS wpt
                                gintArrivalSetupPathCntr = 0
                                gATCFlightPlan.Validate(True, gAcft.GSKts)
                                gGPSFlightPlan.Validate(True, gAcft.GSKts)
                                'if CruiseAltitude has changed, TODDistance has changed

                                If Math.Abs(gsngDistToArriveSetup - gGPSFlightPlan.TODDistance) > 5 Then
                                    ' TOD listeners are notified only when the GPS TOD distance
                                    ' has moved more than 5 from the last notified value.
                                    gsngDistToArriveSetup = gGPSFlightPlan.TODDistance
                                    gOnTODDistanceChanged(CInt(gGPSFlightPlan.TODDistance))
                                    gOnGPSTODPositionChanged(gGPSFlightPlan.TODWaypoint.Position)
                                End If


                                ' The marker spans only the revalidation in this pass.
                                gATCFlt.State.HandledTriggers.Remove("ArrivalRecalc")

                                GoTo SkipIncrement
                            End If
                        End If
                    End If
                End If
            End If
            gintArrivalSetupPathCntr += 1 'if we don't set it higher, we get stuck checking the same thing over and over again w/o letting gGPS object update

SkipIncrement:
            ' Latches the half-way flag when the departure and destination airports differ, or
            ' when within GS/20 nm of the first STAR waypoint, which is three minutes of flight
            ' (12 nm at 240 kt).
            If Not gPastHalfWayOnOutAndBack AndAlso gATCFlightPlan IsNot Nothing _
                AndAlso gATCFlightPlan.DepartureAirport IsNot Nothing AndAlso gATCFlightPlan.DestinationAirport IsNot Nothing Then
                If gATCFlightPlan.DestinationAirport.ICAO_Code <> gATCFlightPlan.DepartureAirport.ICAO_Code Then
                    gPastHalfWayOnOutAndBack = True
                End If

                If gATCFlightPlan.ActiveSTARPlan IsNot Nothing Then
                    If gATCFlightPlan.ActiveSTARPlan.ActiveWaypoints.Count > 0 Then
                        If gATCFlt.DistanceToWaypoint(gATCFlightPlan.ActiveSTARPlan.ActiveWaypoints.First) < gAcft.GSKts / 20 Then gPastHalfWayOnOutAndBack = True

                    End If
                End If

            End If
            If gATCFlightPlan Is Nothing Then
                Exit Sub
            Else
                If gPastHalfWayOnOutAndBack Then
                    If gATCFlightPlan.Type = FlightPlanType.VFR Then
                        ' TimeToDestination is multiplied by 60 to give seconds; VFR flights
                        ' respond inside 5 minutes and always leave the method here.
                        Dim sngSecToDest As Single = gATCFlt.TimeToDestination * 60

                        If sngSecToDest < 5 * 60 Then
                            Trace.WriteLine("reached 5 min based on GS and DistanceToDestination")
                            gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedArrivalSetup)
                            mdictTriggerDistance(FlightTrigger.ReachedArrivalSetup) = Single.MaxValue
                        Else
                            mdictTriggerDistance(FlightTrigger.ReachedArrivalSetup) = sngSecToDest
                        End If
                        Exit Sub
                    ElseIf Not {FlightState.TakeoffIFR, FlightState.DepartureIFR}.Contains(gATCFlt.State.State) Then
                        ' For IFR outside takeoff and departure, this makes sure a TOD exists, and
                        ' revalidates both plans when their TOD points are more than 5 apart.
                        If gATCFlightPlan.TODWaypoint Is Nothing Then gATCFlightPlan.BuildFPRoute(True)
                        If GetDistanceNM(gATCFlightPlan.TODWaypoint.Position, gGPSFlightPlan.TODWaypoint.Position) > 5 Then
                            gATCFlightPlan.Validate(True)
                            gGPSFlightPlan.Validate(True)
                        End If
                        Dim dblDistToTOD As Single = gATCFlt.DistanceToWaypoint(gATCFlightPlan.TODWaypoint)
                        Dim dblDistToVectorStart As Single = Single.MaxValue
                        Dim dblDistToFirstSTARWpt As Single = Single.MaxValue
                        Dim dblDistToFirstApprWpt As Single = Single.MaxValue
                        Dim dblDistToDest As Single = Single.MaxValue

                        ' The vector or approach start distance is shortened by the lead time plus
                        ' 120 s of flight. Example: a 60 s lead at 180 kt removes 180/3600*180 = 9
                        ' nm.
                        If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.VectorStartWpt IsNot Nothing Then
                            dblDistToVectorStart = gATCFlt.DistanceToWaypoint(gATCFlightPlan.VectorStartWpt)
                            dblDistToVectorStart = dblDistToVectorStart - CType(
                                gATCFlightPlan.VectorStartLeadSeconds + 120, Single) / 3600 * gAcft.GSKts
                        ElseIf gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.ApprStartWpt IsNot Nothing Then
                            dblDistToVectorStart = gATCFlt.DistanceToWaypoint(gATCFlightPlan.ApprStartWpt)
                            dblDistToVectorStart = dblDistToVectorStart - CType(
                                gATCFlightPlan.ApprStartLeadSeconds + 120, Single) / 3600 * gAcft.GSKts
                        End If

                        If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DestinationAirport IsNot Nothing AndAlso gPastHalfWayOnOutAndBack Then
                            dblDistToDest = gATCFlt.DistanceToDestination
                        End If

                        ' FirstSTARWpt is refreshed only in EnRouteIFR; in other states the value
                        ' from an earlier pass is used.
                        If gATCFlightPlan.ActiveSTARPlan IsNot Nothing AndAlso gATCFlightPlan.ActiveSTARPlan.ActiveWaypoints.Count > 0 AndAlso gATCFlt.State.State = FlightState.EnRouteIFR Then
                            FirstSTARWpt = gATCFlightPlan.ActiveSTARPlan.ActiveWaypoints.First
                        Else
                            If gATC.PlannedSTAR IsNot Nothing AndAlso gATC.PlannedSTAR.ActiveWaypoints.Count > 0 AndAlso gATCFlt.State.State = FlightState.EnRouteIFR Then
                                FirstSTARWpt = gATC.PlannedSTAR.ActiveWaypoints.First
                            End If
                        End If

                        If FirstSTARWpt IsNot Nothing AndAlso gPastHalfWayOnOutAndBack AndAlso Not FirstSTARWpt.Passed Then
                            ' Subtracting GS/20 nm aims three minutes of flight short of the
                            ' waypoint.
                            dblDistToFirstSTARWpt = gATCFlt.DistanceToWaypoint(FirstSTARWpt) - gAcft.GSKts / 20
                        End If

                        If gATC.PlannedApproach Is Nothing Then gATC.PlannedApproach = gATC.AssignedApproach
                        If gATC.PlannedApproach IsNot Nothing AndAlso gATC.PlannedApproach.ActiveWaypoints.Count > 0 Then
                            msFirstApprWpt = gATC.PlannedApproach.ActiveWaypoints.First
                            ' An "App" first waypoint is treated as a placeholder, and the next
                            ' waypoint is used instead.
                            If msFirstApprWpt.Identifier = "App" Then msFirstApprWpt = gATC.PlannedApproach.ActiveWaypoints.Item(1)
                            dblDistToFirstApprWpt = gATCFlt.DistanceToWaypoint(msFirstApprWpt) - gAcft.GSKts / 20
                        End If

                        '7/29/2016 added because ARRIVAL SECTOR was not getting called when using the EXTEND ARRIVAL Checklist item even though the
                        'min distance was reached
                        If gATCFlightPlan.Type = FlightPlanType.VFR AndAlso gPastHalfWayOnOutAndBack Then
                            dblDistToDest = Math.Min(dblDistToDest - gApproachRadius, dblDistToDest - 15)
                        End If

                        ' The nearest of destination, first approach waypoint, first STAR
                        ' waypoint, TOD and vector start wins; any that were not set stay at
                        ' Single.MaxValue. Subtracting 240 s makes the call four minutes early.
                        ' Example: 20 nm at 240 kt is 300 s, stored as 60, so there is no response
                        ' yet.
                        Dim sngDistToRT As Single = {dblDistToDest, dblDistToFirstApprWpt, dblDistToFirstSTARWpt, dblDistToTOD, dblDistToVectorStart}.Min
                        Dim sngSecToRT As Single = gAcft.SecondsToDistanceNM(sngDistToRT) - 240
                        mdictTriggerDistance(FlightTrigger.ReachedArrivalSetup) = sngSecToRT
                        If sngSecToRT <= 0 Then
                            Trace.WriteLine("dblDistToTOD: " & dblDistToTOD.ToString)
                            Trace.WriteLine("dblDistToFirstSTARWPt: " & dblDistToFirstSTARWpt.ToString)
                            Trace.WriteLine("dblDistToFirstApprWpt: " & dblDistToFirstApprWpt.ToString)
                            Trace.WriteLine("dblDistToDest: " & dblDistToDest.ToString)
                            Trace.WriteLine("reached 4.5 min based on GS and ClosestActiveTriggerDistance")
                            gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedArrivalSetup)
                            mdictTriggerDistance(FlightTrigger.ReachedArrivalSetup) = Single.MaxValue
                        End If
                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure lands here, including reading the ReachedArrivalSetup estimate when it
            ' has no entry. The marker is removed so that CheckOffEnRouteCourse, which exits while
            ' ArrivalRecalc is present, resumes.
            gATCFlt.State.HandledTriggers.Remove("ArrivalRecalc")
        Finally
            gblnCheckingArrivalSetup = False
        End Try
    End Sub

    ''' <summary>
    ''' Gives vector or approach start calls ahead of their lead time. It first creates a vector
    ''' start point through SetVectorStartPoint when there is no start waypoint and the flight is
    ''' VFR, awaiting vectors or on a vectored approach, or when an approach start waypoint has a
    ''' zero lead time.
    ''' </summary>
    Public Sub CheckReachedVectorStartPoint()
        If gATCFlt.State.LongHandledTriggers.Contains("VectorStart") _
        OrElse (gATCFlt.State.LongHandledTriggers.Contains("ApproachStartWpt") _
                AndAlso gATCFlightPlan.VectorStartWpt Is Nothing) Then Exit Sub
        If gATCFlightPlan.VectorStartWpt Is Nothing AndAlso gATCFlightPlan.ApprStartWpt Is Nothing AndAlso
            (gATCFlightPlan.Type = FlightPlanType.VFR OrElse gATCFlt.IsAwaitingVectorStart OrElse (gATC.AssignedApproach IsNot Nothing AndAlso gApproachIsVectored)) _
            OrElse (gATCFlightPlan.ApprStartWpt IsNot Nothing AndAlso gATCFlightPlan.ApprStartLeadSeconds = 0) Then
            gATCFlightPlan.SetVectorStartPoint()
        End If
        If gATCFlightPlan.VectorStartWpt IsNot Nothing Then
            ' Distance divided by NM per minute, times 60, is the seconds to go. Example: 6 nm at
            ' 3 nm/min is 120 s, which responds when VectorStartLeadSeconds is 120 or more. It
            ' responds on each pass within the lead until VectorStart is in LongHandledTriggers.
            If gAcft(gATCFlightPlan.VectorStartWpt.Position) / gAcft.GSNMperMin * 60 <= gATCFlightPlan.VectorStartLeadSeconds Then
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedVectorStartPoint)
                gATCFlt.State.HandledTriggers.Add("ReachedVectorStartPoint")
            End If
        End If
        ' Approach start responses stop once ApproachStartWpt is marked; both branches add the
        ' same ReachedVectorStartPoint marker.
        If gATCFlightPlan.ApprStartWpt IsNot Nothing AndAlso
            gATCFlt.SecondsToWaypoint(gATCFlightPlan.ApprStartWpt) <= gATCFlightPlan.ApprStartLeadSeconds AndAlso
            Not gATCFlt.State.LongHandledTriggers.Contains("ApproachStartWpt") Then
            gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedApproachStartWpt)
            gATCFlt.State.HandledTriggers.Add("ReachedVectorStartPoint")
        End If
    End Sub
    Private mblnCheckingTOD As Boolean
    ''' <summary>
    ''' Stores the seconds to TOD as the estimate on every pass, and responds when TOD is under 30 s
    ''' away or already passed, until ReachedTOD is marked.
    ''' </summary>
    Public Sub CheckReachedTOD()
        Try
            If mblnCheckingTOD Then Exit Sub
            mblnCheckingTOD = True
            If LongHandledTriggers.Contains("ReachedTOD") Then Exit Sub
            If gATCFlightPlan Is Nothing Then Exit Sub
            If gATCFlightPlan.TODWaypoint Is Nothing Then Exit Sub
            mdictTriggerDistance(FlightTrigger.ReachedTOD) = gATCFlt.SecondsToWaypoint(gATCFlightPlan.TODWaypoint)
            If mdictTriggerDistance(FlightTrigger.ReachedTOD) < 30 OrElse gATCFlightPlan.TODWaypoint.Passed Then
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedTOD)
            End If
        Catch
        Finally
            mblnCheckingTOD = False
        End Try

    End Sub
    Private mblnCheckingTODNA As Boolean
    ''' <summary>
    ''' Calls for the next descent step after TOD, using the same lead-time rule as the climb check.
    ''' </summary>
    Public Sub CheckReachedTODNextAltitude()
        Try
            If mblnCheckingTODNA Then Exit Sub

            If Not LongHandledTriggers.Contains("ReachedTOD") Then Exit Sub
            If gNextAssignedAltitude = 0 Then Exit Sub
            If LongHandledTriggers.Contains("ReachedTODNextAltitude") Then Exit Sub
            If HandledTriggers.Contains("InterruptReachedAltChg") Then Exit Sub
            If DynamicFlightTriggers.Contains("DescendXXX") Then Exit Sub

            '7/22/2014 added because SPI would tell us to descend to the NextWaypoint.FirstAltitude below
            'we couldn't see it
            If {AltitudeConstraint.AboveAltitude1, AltitudeConstraint.AtAltitude1, AltitudeConstraint.BetweenAlt1AndAlt2,
                AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.ATC_BetweenAlt1AndAlt2}.
                Contains(gATCFlt.NextWaypoint.AltitudeConstraint) _
            AndAlso gATCFlt.NextWaypoint.OwnerType <> FPWptOwnerType.Unknown _
            AndAlso gATCFlt.NextWaypoint.FirstAltitude >= gNextAssignedAltitude Then Exit Sub

            ' The preceding test exits when the next waypoint has an at, above or between
            ' constraint from a known owner whose first altitude is at or above the next assigned
            ' altitude, so no descent step below that constraint is called.
            mblnCheckingTODNA = True

            Dim nextSec As Single = gAcft.SecondsToAltitude(gATC.AssignedAltitude)
            ' Example: 100 s to the assigned altitude with a 60 s lead stores 40. A response needs
            ' under 60 s to go and a flight minimum altitude below the assigned altitude.
            mdictTriggerDistance(FlightTrigger.ReachedTODNextAltitude) = Math.Max(0, nextSec - gAltitudeChangeLeadTimeSec)
            If Not HandledTriggers.Contains("InterruptReachedAltChg") Then
                If nextSec < gAltitudeChangeLeadTimeSec Then
                    If gATCFlt.FlightMinAltitude < gATC.AssignedAltitude Then gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedTODNextAltitude)
                End If
                Dim bln As Boolean = HandledTriggers.Remove("InterruptReachedAltChg")
            Else
                If nextSec > gAltitudeChangeLeadTimeSec Then HandledTriggers.Remove("InterruptReachedAltChg")
            End If
        Catch
        Finally
            mblnCheckingTODNA = False
        End Try
    End Sub

    Public Property IsOffEnrouteCourse As Boolean
    Private mblnCheckingEnRouteCourse As Boolean

    ''' <summary>
    ''' This is the max distance off course the GPSFlightPlan RouteSegmentTrackDistance could result in based on the current course deviation
    ''' </summary>
    ''' <remarks>Ex. if FltPlan is off the planned track by 10nm, then 15nm is the max distance off course you'd expect the next RteSeg to result in.
    ''' Any result from GPS may mean you're actually on course but the OBS needs to be set to proper course</remarks>
    Public Sub CheckOffEnRouteCourse()
        ' These exits sit outside the Try and run before the re-entry guard. A direct-to, holding
        ' pattern, arrival recalculation, arrival path or pending vector start suspends course
        ' monitoring.
        If LongHandledTriggers.Contains("DirectToWait") Then Exit Sub
        If gATCFlt.NextWaypoint Is Nothing Then Exit Sub
        If gATCFlt.NextWaypoint.Equals(gDirectToWpt) Then Exit Sub
        If gATCFlt.State.HandledTriggers.Contains("ArrivalRecalc") Then Exit Sub
        If LongHandledTriggers.Contains("PublishedHoldingPattern") Then Exit Sub
        If gATCFlt.State.HandledTriggers.Contains("ReachedArrivalPath") Then Exit Sub
        If gATCFlt.IsAwaitingVectorStart Then Exit Sub
        Try
            If mblnCheckingEnRouteCourse Then Exit Sub
            If gATCFlt.NextWaypoint Is Nothing Then Exit Sub
            If gATCFlt.NextWaypoint.PreviousWaypoint Is Nothing Then Exit Sub
            If gATCFlt.NextWaypoint.PreviousWaypoint.ManualTermination Then Exit Sub
            mblnCheckingEnRouteCourse = True

            Dim ptPrev As FPWpt = gATCFlt.NextWaypoint.PreviousWaypoint
            Dim ptArriveTarget As FPWpt = gATCFlt.NextWaypoint

            'when the gattFlt.sTeState.State = FlightState.EnRouteIFR, gATCFlt.NextWaypoint is always the first approach Wpt in gATCFlightPlan.Route
            'We're changing the ArrivalTarget to the RouteSegment PrevWpt and last gGPSFlightPath.Route Wpt
            If Not gAutoLoadRecommendedProcedures AndAlso gGPSFlightPlan.ActiveApproachPlan Is Nothing _
            AndAlso gATCFlightPlan.ActiveApproachPlan IsNot Nothing AndAlso (gATCFlt.NextWaypoint.Identifier = gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints.First.Identifier OrElse gATCFlt.NextWaypoint.Identifier = "App") _
            OrElse (gATC.AssignedApproach IsNot Nothing AndAlso gATCFlt.NextWaypoint.Identifier = gATC.AssignedApproach.ActiveWaypoints.First.Identifier AndAlso {FlightState.EnRouteIFR, FlightState.IFRDescent}.Contains(gATCFlt.State.State)) Then
                ' The segment is measured to the ATC plan's last route waypoint instead in two
                ' cases: the next waypoint is the first approach waypoint (or "App") while the GPS
                ' has no approach loaded under manual procedures; or it is the assigned approach's
                ' first waypoint while en route or in IFR descent.
                ptArriveTarget = gATCFlightPlan.Route.Last
            End If

            ' Nothing is evaluated within gOffCourseWarningInterval seconds of the last course or
            ' heading report, nor unless the aircraft is abeam the segment.
            If Now.Subtract(TimeReportedOffCourse).TotalSeconds > gOffCourseWarningInterval Then
                If PositionIsAbeamSegment(gAcft.Position, ptPrev, ptArriveTarget) Then
                    ' The allowance is the turn anticipation distance when a following waypoint
                    ' exists. Otherwise, when banked over 5 degrees and not yet flagged off
                    ' course, it is twice the turn radius at that bank capped at 25 degrees, but
                    ' at least 7 times gAllowedCourseDeviation. It is never less than
                    ' gAllowedCourseDeviation. Example: with 1 nm allowed and a 30 degree bank
                    ' whose 25 degree radius doubles to 3 nm, the allowance is 7 nm.
                    Dim sngMaxDistance As Single = gAllowedCourseDeviation
                    If ptArriveTarget IsNot Nothing AndAlso ptArriveTarget.SubsequentWaypoint IsNot Nothing Then
                        sngMaxDistance = gATCFlt.DistanceForTurn(ptArriveTarget.Track, ptArriveTarget.SubsequentWaypoint.Track, gAcft.GSKts)
                    Else
                        If Math.Abs(gAcft.BankAngle) > 5 AndAlso Not IsOffEnrouteCourse Then
                            sngMaxDistance = CSng(GetTurnRadiusForBankAngle(gAcft.GSKts, Math.Min(Math.Abs(gAcft.BankAngle), 25)) * 2)
                            sngMaxDistance = Math.Max(7 * gAllowedCourseDeviation, sngMaxDistance)
                        End If
                    End If
                    sngMaxDistance = Math.Max(sngMaxDistance, gAllowedCourseDeviation)
                    Dim sngDistOff As Single = Math.Abs(gATCFlt.DistanceOffCourse)
                    ' With the manual-procedures substitution, the deviation is measured from the
                    ' previous waypoint to the GPS plan's last route point.
                    If Not gAutoLoadRecommendedProcedures AndAlso gGPSFlightPlan.ActiveApproachPlan Is Nothing AndAlso gATCFlightPlan.ActiveApproachPlan IsNot Nothing Then
                        If gATCFlt.NextWaypoint.Identifier = gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints.First.Identifier _
                        OrElse gATCFlt.NextWaypoint.Identifier = "App" Then
                            sngDistOff = CSng(Math.Abs(GetDistanceOffCourseNM(gATCFlt.NextWaypoint.PreviousWaypoint.Position, gGPSFlightPlan.Route.Last.Position, gAcft.Position)))
                        End If
                    End If
                    If sngMaxDistance <> 0 Then
                        If sngDistOff > Math.Abs(sngMaxDistance) Then  'only look for course deviation beyond gAllowedCourseDeviation (max snging error less 0.1nm)
                            If Not IsOffEnrouteCourse Then
                                ' A report needs a growing deviation, above the last recorded one,
                                ' with wings within 5 degrees of level; the distance is re-read
                                ' and rechecked against the allowance before reporting.
                                If sngDistOff > mintOffCourseDistance Then
                                    'This code was added because if we take a vector off course, and SPI pulls an AT within Distance() trigger
                                    'then it's far off again, Distance() will still consider the off course Distance as the last waypoint, false alarm
                                    'it should reset mintOffCourseDistance in TurnToIntercept() when a new vector gets issued so you get this warning
                                    If Math.Abs(gAcft.BankAngle) < 5 Then
                                        sngDistOff = Math.Abs(gATCFlt.DistanceOffCourse)
                                        If sngDistOff <= sngMaxDistance Then GoTo SkipOffCourse 'changed from Exit Sub   because this is skipping the OffEnRouteCourse trigger
                                        ' Recording the reported distance raises the bar for the
                                        ' next report; IsOffEnrouteCourse is not set here.
                                        mintOffCourseDistance = sngDistOff
                                        TimeReportedOffCourse = Now
                                        gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.OffEnRouteCourse)
                                        GoTo SkipOffCourse
                                    End If


                                End If
                            End If
                        End If
                    End If

                    ' Recorded on every abeam evaluation that does not report, so the next report
                    ' needs the deviation to exceed this pass's value.
                    mintOffCourseDistance = sngDistOff
                End If
            End If
SkipOffCourse:
            Exit Sub
        Catch
        Finally
            mblnCheckingEnRouteCourse = False
        End Try
    End Sub
    Private mblnCheckingSIDClimb As Boolean
    ''' <summary>
    ''' Enforces at-or-below SID altitude restrictions and announces when the last one is behind; it
    ''' runs only while the next waypoint belongs to the SID.
    ''' </summary>
    Public Sub CheckAboveSIDAltitudeRestriction()
        If gIgnoreSIDAltitudeRestrictions Then Exit Sub
        If gATC Is Nothing OrElse gATC.AssignedSID Is Nothing Then Exit Sub
        If gATCFlt.State.LongHandledTriggers.Contains("PastLastClimbAltRestriction") Then Exit Sub
        If gATCFlightPlan.PastLastClimbAltRestriction Then Exit Sub
        ' A missing next waypoint is resolved before the SID ownership test.
        If gATCFlt.NextWaypoint Is Nothing Then gATCFlt.SetNearestActiveWaypoint()
        Try
            If mblnCheckingSIDClimb Then Exit Sub
            If gATCFlt.NextWaypoint.OwnerType <> FPWptOwnerType.SID Then Exit Sub
            mblnCheckingSIDClimb = True
            ' Asks the assigned SID for its next at-or-below constrained waypoint relative to the
            ' previous waypoint, and publishes its altitude through SIDClimbRestrictionAltitude;
            ' CheckOffEnRouteAltitude stands aside while that value is above zero.
            Dim wptSIDAlt As FPWpt = gATC.AssignedSID.GetNextAtOrBelowAltConstrainedWpt(gATCFlt.NextWaypoint.PreviousWaypoint)
            '11/2/2016 Added because INDRA SID TLA 4Q has a PropTurn to Waypoint with AtOrAbove Altitude constraint. But if GPS
            'is handling pilot ops it could be using either the active or next GPS SIDPlan.

            If wptSIDAlt IsNot Nothing Then
                If {AltitudeConstraint.AtAltitude1, AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.ATC_BelowAltitude}.Contains(wptSIDAlt.AltitudeConstraint) Then
                    gATCFlt.SIDClimbRestrictionAltitude = wptSIDAlt.FirstAltitude.Value
                    If gAcft.IndicatedAltitudeMSL > wptSIDAlt.FirstAltitude Then
                        If Not HandledTriggers.Contains("AboveSIDAltitudeRestriction") Then
                            If Now.Subtract(mtimAboveSIDAltitudeRestriction).TotalSeconds > gAltWarningInterval Then
                                ' The aircraft is already above the restriction, so only the
                                ' second clause can hold: more than gAltVar above it and not
                                ' descending at gAltChgRate. Example with restriction 5000,
                                ' gAltVar 200 and gAltChgRate 500: at 5300 ft and -100 fpm it
                                ' responds, at -800 fpm it does not.
                                If gAcft.IndicatedAltitudeMSL < wptSIDAlt.FirstAltitude - gAltVar AndAlso gAcft.VerticalSpeedFPM < gAltChgRate OrElse
                                    gAcft.IndicatedAltitudeMSL > wptSIDAlt.FirstAltitude + gAltVar AndAlso gAcft.VerticalSpeedFPM > -gAltChgRate Then
                                    HandledTriggers.Add("AboveSIDAltitudeRestriction")
                                    mtimAboveSIDAltitudeRestriction = Now
                                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.AboveSIDAltitudeRestriction)
                                End If
                            End If

                        End If
                    End If
                    mblnCheckingSIDClimb = False
                    Exit Sub
                ElseIf {AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2}.Contains(wptSIDAlt.AltitudeConstraint) Then
                    ' For an altitude window the higher of the two altitudes is the restriction,
                    ' while the band test uses SecondAltitude.
                    gATCFlt.SIDClimbRestrictionAltitude = Math.Max(wptSIDAlt.FirstAltitude.Value, wptSIDAlt.SecondAltitude.Value)
                    If gAcft.IndicatedAltitudeMSL > gATCFlt.SIDClimbRestrictionAltitude Then
                        If Not HandledTriggers.Contains("AboveSIDAltitudeRestriction") Then
                            If Now.Subtract(mtimAboveSIDAltitudeRestriction).TotalSeconds > gAltWarningInterval Then
                                If gAcft.IndicatedAltitudeMSL < wptSIDAlt.SecondAltitude - gAltVar AndAlso gAcft.VerticalSpeedFPM < gAltChgRate OrElse
                                    gAcft.IndicatedAltitudeMSL > wptSIDAlt.SecondAltitude + gAltVar AndAlso gAcft.VerticalSpeedFPM > -gAltChgRate Then
                                    HandledTriggers.Add("AboveSIDAltitudeRestriction")
                                    mtimAboveSIDAltitudeRestriction = Now
                                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.AboveSIDAltitudeRestriction)
                                End If
                            End If
                        End If

                    End If
                End If
            ElseIf Not LongHandledTriggers.Contains("PastLastClimbAltRestriction") Then
                ' With no constrained waypoint left, the restriction is cleared and
                ' PastLastClimbAltRestriction marks the SID as done. CheckReachedNextClimbAltitude
                ' and CheckOffEnRouteAltitude test a different string, PastLastSIDAltRestriction,
                ' which this method does not add.
                gATCFlt.SIDClimbRestrictionAltitude = 0
                LongHandledTriggers.Add("PastLastClimbAltRestriction")
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.PastLastSIDAltitudeRestriction)
                Exit Sub
            End If
            mblnCheckingSIDClimb = False
            Exit Sub
        Catch
        Finally
            mblnCheckingSIDClimb = False
        End Try
    End Sub

    Private mblnCheckingAlt As Boolean
    Private mtimLastOffEnRouteReported As DateTime
    Private mtimAboveSIDAltitudeRestriction As DateTime

    ''' <summary>
    ''' Warns about off-altitude flight en route.
    ''' </summary>
    Public Sub CheckOffEnRouteAltitude()

        ' Skipped while the flight is climbing or descending faster than gAltChgRate with an
        ' assigned altitude other than cruise.
        If Not (gATCFlightPlan IsNot Nothing AndAlso (gATC.AssignedAltitude <> gATCFlightPlan.CruiseAltitude AndAlso gAcft IsNot Nothing AndAlso Math.Abs(gAcft.VerticalSpeedFPM) > gAltChgRate)) Then
            ' Active when SID restrictions are ignored or the PastLastSIDAltRestriction marker is
            ' absent; a positive SID restriction altitude suspends it.
            If gIgnoreSIDAltitudeRestrictions OrElse Not LongHandledTriggers.Contains("PastLastSIDAltRestriction") Then
                If gATCFlt.SIDClimbRestrictionAltitude > 0 Then GoTo SkipCheckOffEnRouteAltitude

                ' A controller-set altitude restarts the warning interval, which gives the pilot
                ' that long to comply before any warning.
                If ControllerSetAltitude Then
                    mtimLastOffEnRouteReported = Now
                    ControllerSetAltitude = False
                    GoTo SkipCheckOffEnRouteAltitude
                End If

                Try
                    If mblnCheckingAlt Then Exit Sub
                    'make sure we're on the correct FltPath first
                    If gATC.AssignedAltitude <= 0 Then Exit Sub 'Not valid
                    mblnCheckingAlt = True
                    If Now.Subtract(mtimLastOffEnRouteReported).TotalSeconds > gAltWarningInterval Then
                        ' AndAlso binds tighter than OrElse: the aircraft is below the band and
                        ' not climbing at gAltChgRate, or above it and not descending at that
                        ' rate. Example with assigned 8000, gAltVar 200 and gAltChgRate 500: 7700
                        ' ft at 0 fpm counts, 7700 ft at 800 fpm does not.
                        If gAcft.IndicatedAltitudeMSL < gATC.AssignedAltitude - gAltVar AndAlso gAcft.VerticalSpeedFPM < gAltChgRate OrElse
                            gAcft.IndicatedAltitudeMSL > gATC.AssignedAltitude + gAltVar AndAlso (gAcft.VerticalSpeedFPM > -gAltChgRate) Then
                                ' A report needs more than 10 counted passes; the count is not
                                ' reset when the aircraft is back inside the band, so the passes
                                ' need not be consecutive.
                                mOffAltitudeCnt += 1
                                If mOffAltitudeCnt > 10 Then
                                    mOffAltitudeCnt = 0
                                    mtimLastOffEnRouteReported = Now
                                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.OffEnRouteAltitude)
                                End If
                        End If
                    End If
                Catch ex As Exception
                Finally
                    mblnCheckingAlt = False
                End Try
            End If
        End If
SkipCheckOffEnRouteAltitude:
    End Sub

    ''' <summary>
    ''' Checks to see if plane is below alt
    ''' </summary>
    ''' <remarks>VerticalSpeed.Altitude  must be within gAltVar of gattFlt.AltitudeMSL.Altitude, otherwise the trigger is inactive</remarks>
    Private mblnCheckingForAltBelow As Boolean
    Private mblnCheckingForAltAbove As Boolean
    Private mtimLastBelowAlt As DateTime
    Private mtimLastAboveAlt As DateTime
    ''' <summary>
    ''' Below-altitude warning throttled by gAltWarningInterval: it needs the aircraft more than
    ''' gAltVar low and not climbing at gAltChgRate or more.
    ''' </summary>
    Public Sub CheckBelowAssignedAltitude()
        Try
            If mblnCheckingForAltBelow Then Exit Sub
            'make sure we're on the correct FltPath first
            If gATC.AssignedAltitude <= 0 Then Exit Sub 'Not valid
            mblnCheckingForAltBelow = True
            If Now.Subtract(mtimLastBelowAlt).TotalSeconds > gAltWarningInterval Then
                If gAcft.IndicatedAltitudeMSL < gATC.AssignedAltitude - gAltVar Then 'below alt
                    If gAcft.VerticalSpeedFPM < gAltChgRate Then
                        mtimLastBelowAlt = Now
                        gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.BelowAssignedAltitude)
                    End If
                End If
            End If
        Catch
        Finally
            mblnCheckingForAltBelow = False
        End Try
    End Sub

    Public Sub CheckAboveAssignedAltitude()
        ' Not applied when cleared to cruise altitude.
        If gATCFlightPlan IsNot Nothing AndAlso gATC.AssignedAltitude = gATCFlightPlan.CruiseAltitude Then Exit Sub

        Try
            If mblnCheckingForAltAbove Then Exit Sub
            'make sure we're on the correct FltPath first
            If gATC.AssignedAltitude <= 0 Then Exit Sub 'Not valid
            mblnCheckingForAltAbove = True
            If Now.Subtract(mtimLastAboveAlt).TotalSeconds > gAltWarningInterval Then

                If gAcft.IndicatedAltitudeMSL > gATC.AssignedAltitude + gAltVar AndAlso (gAcft.VerticalSpeedFPM > -gAltChgRate) Then
                    mtimLastAboveAlt = Now
                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.AboveAssignedAltitude)


                End If
            End If
        Catch
        Finally
            mblnCheckingForAltAbove = False
        End Try
    End Sub

    Public Property IsOffApproachCourse As Boolean

    Private mblnCheckingCrsToFix As Boolean
    ''' <summary>
    ''' Reports drift off the approach course, at most once per half of gOffCourseWarningInterval
    ''' since the last course or heading report.
    ''' </summary>
    Public Sub CheckOffApproachCourse()
        '7/29/2016 added because the vector to final extended too far
        Static sngLastDistOff = 0
        Dim dblDist As Single
        If gATCFlt.NextWaypoint Is Nothing OrElse LongHandledTriggers.Contains("DirectToWait") OrElse gATCFlt.NextWaypoint.Equals(gDirectToWpt) OrElse gATCFlt.State.HandledTriggers.Contains("ReachedArrivalPath") Then Exit Sub
        Try

            If mblnCheckingCrsToFix Then Exit Sub
            mblnCheckingCrsToFix = True
            Dim timNow As DateTime = Now
            If timNow.Subtract(TimeReportedOffCourse).TotalSeconds > gOffCourseWarningInterval / 2 Then
                dblDist = gATCFlt.DistanceOffCourse
                ' AndAlso binds tighter than OrElse: the aircraft is more than a third of
                ' gVectorLegDistance off, or more than 0.2 nm off and further than at the previous
                ' evaluation. Example: a 3 nm leg gives a 1 nm threshold, and 0.5 nm off after 0.3
                ' nm last time also reports.
                If Math.Abs(dblDist) > gVectorLegDistance / 3 OrElse Math.Abs(dblDist) > 0.2 AndAlso Math.Abs(dblDist) > Math.Abs(mscVectorLegDistance) Then 'So we don't just constantly report this
                    Dim sngBank As Single = gAcft.BankAngle
                    If Math.Abs(sngBank) < 5 Then
                        TimeReportedOffCourse = Now
                        ' Sets the flag that CheckReturnedToApproachCourse reads; only Clear
                        ' resets it.
                        IsOffApproachCourse = True
                        gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.OffApproachCourse)
                    End If
                End If
                ' Recorded on every evaluation, whether reported or not.
                mscVectorLegDistance = dblDist
            End If

        Catch
        Finally
            mblnCheckingCrsToFix = False
        End Try
    End Sub

    Dim mblnReturnedToApprCourse As Boolean
    ''' <summary>
    ''' Responds while the aircraft is flagged off course and within 0.1 nm of the course; a
    ''' distance of exactly zero is excluded.
    ''' </summary>
    Public Sub CheckReturnedToApproachCourse()
        Try
            If mblnReturnedToApprCourse Then Exit Sub
            If IsOffApproachCourse Then
                mblnReturnedToApprCourse = True
                Dim sngDist As Single = gATCFlt.DistanceOffCourse
                Dim sngTurnBank As Integer = gAcft.SizeOfTurn(CSng(gATCFlt.NextWaypoint.Track))
                If sngDist <> 0 AndAlso Math.Abs(sngDist) < 0.1 Then
                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReturnedToApproachCourse)
                End If
            End If
        Catch
        Finally
            mblnReturnedToApprCourse = False
        End Try
    End Sub
    Dim mblnCheckingApprHdg As Boolean
    Dim mblnCheckingApprCrs As Boolean

    ''' <summary>
    ''' Reports a heading more than gHdgVar away from the assigned heading with wings level, once
    ''' per state through OffApprHdg.
    ''' </summary>
    Public Sub CheckOffApproachHeading()
        If gATCFlt.NextWaypoint Is Nothing OrElse LongHandledTriggers.Contains("DirectToWait") OrElse gATCFlt.NextWaypoint.Equals(gDirectToWpt) Then Exit Sub

        Try
            If mblnCheckingApprHdg Then Exit Sub
            If gATC.AssignedHeading <= 0 Then Exit Sub 'Not valid
            mblnCheckingApprHdg = True
            If Math.Abs(Geo.TurnToBearingDegrees(gAcft.MagHeading, gATC.AssignedHeading)) <= gHdgVar Then Exit Sub
            If Math.Abs(gAcft.BankAngle) >= 5 Then Exit Sub
            If Now.Subtract(TimeReportedOffCourse).TotalSeconds <= gHeadingWarningInterval OrElse HandledTriggers.Contains("OffApprHdg") Then Exit Sub
            ' The timestamp is refreshed before the decision, so any pass that gets this far
            ' starts a new gHeadingWarningInterval even when nothing is reported.
            TimeReportedOffCourse = Now
            Dim sngCurrHdgVar As Single = Math.Abs(Geo.TurnToBearingDegrees(gAcft.MagHeading, gATC.AssignedHeading))
            If sngCurrHdgVar > gHdgVar Then
                ' Only a deviation at least as large as the last recorded one is reported, so an
                ' aircraft that is turning back is left alone.
                If sngCurrHdgVar >= mLastHeadingVar Then
                    HandledTriggers.Add("OffApprHdg")
                    TimeReportedOffCourse = Now
                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.OffApproachHeading)
                End If
            End If
            mLastHeadingVar = sngCurrHdgVar
        Catch
        Finally
            mblnCheckingApprHdg = False
        End Try
    End Sub

    ''' <summary>
    ''' Reports flying off the assigned heading only while the aircraft is flagged off the en-route
    ''' course.
    ''' </summary>
    Public Sub CheckOffAssignedHeading()
        ' Static start time: the first pass that gets past the heading and bank tests starts a 30
        ' second wait, and each evaluation after that wait restarts it.
        Static sltTimeSinceLastTrigger As DateTime = DateTime.MaxValue
        If LongHandledTriggers.Contains("DirectToWait") OrElse gATCFlt.NextWaypoint Is Nothing OrElse gATCFlt.NextWaypoint.Equals(gDirectToWpt) Then Exit Sub
        Try
            If mblnCheckingApprCrs Then Exit Sub
            'Only condition this trigger for when the plane is OFF the expected route/course
            If gATC.AssignedHeading = 0 OrElse Not IsOffEnrouteCourse Then Exit Sub
            mblnCheckingApprCrs = True
            If Math.Abs(Geo.TurnToBearingDegrees(gAcft.MagHeading, gATC.AssignedHeading)) <= gHdgVar Then Exit Sub
            If Math.Abs(gAcft.BankAngle) >= 15 Then Exit Sub
            If sltTimeSinceLastTrigger = DateTime.MaxValue Then sltTimeSinceLastTrigger = Now
            If Now.Subtract(sltTimeSinceLastTrigger).TotalSeconds <= 30 Then Exit Sub
            If HandledTriggers.Contains("OffAssignedCourse") Then Exit Sub
            sltTimeSinceLastTrigger = Now
            ' GetTurnToCourseDegrees is used here rather than TurnToBearingDegrees, and the result
            ' shares mLastHeadingVar with the approach heading check.
            Dim intcourseVar As Integer = Math.Abs(Geo.GetTurnToCourseDegrees(gAcft.MagHeading, gATC.AssignedHeading))
            If intcourseVar >= mLastHeadingVar Then
                HandledTriggers.Add("OffAssignedCourse")
                sltTimeSinceLastTrigger = Now
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.OffAssignedHeading)
            End If
            mLastHeadingVar = intcourseVar
        Catch
        Finally
            mblnCheckingApprCrs = False
        End Try
    End Sub

    Private mblnCheckingOffRstrSpd As Boolean
    Private mtimLastOffSpeed As DateTime

    ''' <summary>
    ''' The speed limit is raised to at least 290 kt for heavy aircraft, and a report needs more
    ''' than 10 kt over it, at most once a minute and once per state. Example: a 210 restriction for
    ''' a heavy becomes 290, so 301 kt reports.
    ''' </summary>
    Public Sub CheckOffRestrictedSpeed()
        If gATCIgnoresSpeedLimits Then Exit Sub
        Try
            If mblnCheckingOffRstrSpd Then Exit Sub
            If gATCFlt.ActiveSpeedRestriction = 0 Then Exit Sub 'Not valid

            mblnCheckingOffRstrSpd = True
            Dim sngSpd As Integer = gATCFlt.ActiveSpeedRestriction
            'Raptor can fly much faster than BaronG58
            If gAcft.IsHeavy Then sngSpd = Math.Max(gATCFlt.ActiveSpeedRestriction, 290)

            If gAcft.IASKts > sngSpd + 10 AndAlso Now.Subtract(mtimLastOffSpeed).TotalSeconds > 60 Then
                If Not HandledTriggers.Contains("OffRestrSpd") Then
                    HandledTriggers.Add("OffRestrSpd")
                    mtimLastOffSpeed = Now
                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.OffRestrictedSpeed)
                End If
            End If

        Catch
        Finally
            mblnCheckingOffRstrSpd = False
        End Try
    End Sub

    Dim mblnCheckingOffAltSpd As Boolean
    Dim mtimLastSpeedAlt As DateTime

    ''' <summary>
    ''' Below 9800 ft with no active restriction the limit is 260 kt, or 290 kt for heavy aircraft,
    ''' with no 10 kt tolerance; it reports at most once a minute and once per state.
    ''' </summary>
    Public Sub CheckOffAltitudeSpeed()
        If gATCIgnoresAltitudeSpeedLimit Then Exit Sub
        'Below 10000' they can only fly as fast as ???
        Try
            If mblnCheckingOffAltSpd Then Exit Sub
            mblnCheckingOffAltSpd = True
            If gAcft.IndicatedAltitudeMSL >= 9800 OrElse gATCFlt.ActiveSpeedRestriction <> 0 Then Exit Sub
            Dim sngSpd As Integer = 260
            'Raptor can fly much faster than BaronG58
            If gAcft.IsHeavy Then sngSpd = 290

            If gAcft.IASKts > sngSpd AndAlso Now.Subtract(mtimLastSpeedAlt).TotalSeconds > 60 Then
                If Not HandledTriggers.Contains("OffAltSpd") Then
                    HandledTriggers.Add("OffAltSpd")
                    mtimLastSpeedAlt = Now
                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.OffAltitudeSpeed)
                End If
            End If
        Catch
        Finally
            mblnCheckingOffAltSpd = False
        End Try
    End Sub

    Dim mblnCheckingApprAlt As Boolean
    Dim mtimLastApproachAltCheck As DateTime

    ''' <summary>
    ''' Approach altitude band check with half the usual warning interval and no marker, so it can
    ''' repeat every gAltWarningInterval/2 seconds while the aircraft is outside the band.
    ''' </summary>
    Public Sub CheckOffApproachAltitude()
        Try
            If mblnCheckingApprAlt Then Exit Sub
            'make sure we're on the correct FltPath first
            If gATC.AssignedAltitude <= 0 Then Exit Sub 'Not valid
            mblnCheckingApprAlt = True
            If Now.Subtract(mtimLastApproachAltCheck).TotalSeconds > gAltWarningInterval / 2 Then
                If gAcft.IndicatedAltitudeMSL < gATC.AssignedAltitude - gAltVar AndAlso gAcft.VerticalSpeedFPM < gAltChgRate OrElse
                    gAcft.IndicatedAltitudeMSL > gATC.AssignedAltitude + gAltVar AndAlso gAcft.VerticalSpeedFPM > -1 * gAltChgRate Then
                    mtimLastApproachAltCheck = Now
                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.OffApproachAltitude)
                End If
            End If
        Catch
        Finally
            mblnCheckingApprAlt = False
        End Try
    End Sub

    ''' <summary>
    ''' Latches gPastHalfWayOnOutAndBack once the distance past the first route waypoint reaches 40%
    ''' of the plan distance, for example 40 nm of a 100 nm plan; it never sets the flag back.
    ''' </summary>
    Private Function IsPastHalfWayOnOutAndBack() As Boolean
        If gATCFlightPlan IsNot Nothing Then
            If gATCFlt.DistancePastWaypoint(gATCFlightPlan.Route(0)) >= 0.4 * gATCFlightPlan.PlanDistance Then
                gPastHalfWayOnOutAndBack = True
            End If
        End If
        Return gPastHalfWayOnOutAndBack
    End Function

    Private mblnCheckingAproachRadius As Boolean
    ''' <summary>
    ''' Responds once when inside the approach radius; for an out-and-back flight it first waits for
    ''' the half-way latch.
    ''' </summary>
    Public Sub CheckReachedApproachRadius()
        Try
            If mblnCheckingAproachRadius Then Exit Sub
            mblnCheckingAproachRadius = True
            If LongHandledTriggers.Contains("ReachedApproachRadius") Then Exit Sub
            If gATCFlightPlan Is Nothing Then Exit Sub
            ' The airport codes are compared case-insensitively here but case-sensitively for the
            ' distance choice below, so mixed-case codes can take different branches.
            If gATCFlightPlan.DestinationAirportICAOCode.ToUpper = gATCFlightPlan.DepartureAirportICAOCode.ToUpper Then
                Dim blnPastHalfWay As Boolean = IsPastHalfWayOnOutAndBack()
            Else
                gPastHalfWayOnOutAndBack = True
            End If
            If Not gPastHalfWayOnOutAndBack Then
                mblnCheckingAproachRadius = False
                Exit Sub
            End If

            ' An Integer, so the Double result is rounded to whole miles. Round trips use the
            ' along-route distance to the destination minus max(gApproachRadius, GS/15); other
            ' flights use the direct distance minus max(gApproachRadius, GS/25). Example: 25 nm
            ' direct at 240 kt with a 10 nm radius gives 25 - max(10, 9.6) = 15.
            Dim BehindApprRadius As Integer = 0
            If gATCFlightPlan.DestinationAirportICAOCode = gATCFlightPlan.DepartureAirportICAOCode Then
                BehindApprRadius = gATCFlt.DistanceToDestination - Math.Max(gApproachRadius, gAcft.GSKts / 15)
            Else
                BehindApprRadius = gAcft(gATCFlightPlan.DestinationAirport.Position) -
                        Math.Max(gApproachRadius, gAcft.GSKts / 25)
            End If

            Dim SecToRadius As Single = gAcft.SecondsToDistanceNM(CType(BehindApprRadius, Single))

            mdictTriggerDistance(FlightTrigger.ReachedApproachRadius) = SecToRadius
            ' Because the value is in whole miles, under 0.5 means zero or less.
            If BehindApprRadius < 0.5 Then
                gATCFlt.State.LongHandledTriggers.Add("ReachedApproachRadius")
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedApproachRadius)
                Exit Sub
            End If
        Catch
        Finally
            mblnCheckingAproachRadius = False
        End Try
    End Sub

    Private mblnCheckingDestTowerRadius As Boolean
    ''' <summary>
    ''' Once past half way, responds on each pass when within the larger of gTowerRadius + 5 and 11;
    ''' for example, a radius of 4 gives 11 and a radius of 8 gives 13.
    ''' </summary>
    Public Sub CheckReachedDestinationTowerRadius()
        Try
            If mblnCheckingDestTowerRadius Then Exit Sub
            mblnCheckingDestTowerRadius = True
            If LongHandledTriggers.Contains("DestinationTowerRadius") Then Exit Sub
            If gATCFlt.DestinationAirport Is Nothing Then Exit Sub
            If Not gPastHalfWayOnOutAndBack Then Exit Sub
            If gAcft(gATCFlt.DestinationAirport.Position) < Math.Max(gTowerRadius + 5, 11) Then
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedDestinationTowerRadius)
            End If
        Catch ex As Exception
            Dim s As String = ex.Message
        Finally
            mblnCheckingDestTowerRadius = False
        End Try
    End Sub

    '1/17/2018 we need to add this because of play08 where ATC is forcing us to fly over a fix at 17K for some reason
    Public Sub CheckReachedNextFltPlanWaypoint()
        ' Responds each time the flight's next waypoint changes; the first call after Clear only
        ' records it.
        If gATCFlightPlan Is Nothing Then Exit Sub
        If gATCFlt.NextWaypoint Is Nothing OrElse gAcft Is Nothing OrElse gAcft.OnGround Then Exit Sub
        If msLastFltPlanNextWpt Is Nothing Then msLastFltPlanNextWpt = gATCFlt.NextWaypoint : Exit Sub
        If msLastFltPlanNextWpt.Equals(gATCFlt.NextWaypoint) Then Exit Sub
        If gATCFlt.State.HandledTriggers.Contains("ReachedFltPlanWpt") Then Exit Sub
        ' For manual-termination climb legs (CA, FA, VA) that have a following waypoint, the
        ' change is reported only once the aircraft reaches the leg's FirstAltitude. Until then
        ' the recorded waypoint is not updated, so the test repeats on every pass.
        If gATCFlt.NextWaypoint.ManualTermination AndAlso gATCFlt.NextWaypoint.SubsequentWaypoint IsNot Nothing AndAlso {WaypointType.CA_CourseToAlt, WaypointType.FA_CourseFromFixToAltitude,
           WaypointType.VA_HeadingToAltitude}.Contains(CType(gATCFlt.NextWaypoint.Tag.Type, WaypointType)) Then
            If gAcft.IndicatedAltitudeMSL >= gATCFlt.NextWaypoint.Tag.FirstAltitude Then
                msLastFltPlanNextWpt = gATCFlt.NextWaypoint
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedNextFltPlanWaypoint)
            End If
        Else
            If Not msLastFltPlanNextWpt.Equals(gATCFlt.NextWaypoint) Then
                msLastFltPlanNextWpt = gATCFlt.NextWaypoint
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedNextFltPlanWaypoint)
            End If
        End If
    End Sub

    Private mblnCheckingFirstSTARWpt As Boolean
    ''' <summary>
    ''' The time buffer is max(GS/15, 20) seconds, and it responds when under the buffer plus 60 s
    ''' or when the waypoint is already passed. Example: 300 kt gives 20 s, so it responds under 80
    ''' s. The stored estimate is the time minus the buffer.
    ''' </summary>
    Public Sub CheckReachedFirstSTARWaypoint()
        Try
            If mblnCheckingFirstSTARWpt Then Exit Sub
            If gATC.AssignedSTAR Is Nothing Then Exit Sub
            If gATC.AssignedSTAR.ActiveWaypoints.Count = 0 Then Exit Sub
            mblnCheckingFirstSTARWpt = True
            If LongHandledTriggers.Contains("FirstSTARWaypoint") Then Exit Sub
            If gATCFlt.State.HandledTriggers.Contains("ReachedArrivalPath") Then Exit Sub

            Dim FirstWpt As FPWpt = gATC.AssignedSTAR.ActiveWaypoints.First

            Dim sngTime As Single = gATCFlt.SecondsToWaypoint(FirstWpt)

            Dim sngBuffer As Double = Math.Max(gAcft.GSKts / 15, 20)
            mdictTriggerDistance(FlightTrigger.ReachedFirstSTARWaypoint) = CType(sngTime - sngBuffer, Single)
            If sngTime < sngBuffer + 60 OrElse FirstWpt.Passed Then
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedFirstSTARWaypoint)
            End If
        Catch
        Finally
            mblnCheckingFirstSTARWpt = False
        End Try
    End Sub

    Private mblnNextSTARWpt As Boolean
    ''' <summary>
    ''' After FirstSTARWaypoint is marked, responds each time the next waypoint's identifier
    ''' changes, and the first call only records it. Holding patterns suspend it, and the STAR needs
    ''' at least two active waypoints.
    ''' </summary>
    Public Sub CheckReachedNextSTARWaypoint()
        Try
            If mblnNextSTARWpt Then Exit Sub
            If gATCFlightPlan Is Nothing Then Exit Sub

            If gATC.AssignedSTAR Is Nothing Then Exit Sub
            If gATC.AssignedSTAR.ActiveWaypoints Is Nothing Then Exit Sub
            If gATC.AssignedSTAR.ActiveWaypoints.Count < 2 Then Exit Sub
            mblnNextSTARWpt = True
            If LongHandledTriggers.Contains("PublishedHoldingPattern") Then Exit Sub
            If Not LongHandledTriggers.Contains("FirstSTARWaypoint") Then Exit Sub
            If mfwptLastSTARWpt Is Nothing Then mfwptLastSTARWpt = gATCFlt.NextWaypoint : mblnNextSTARWpt = False : Exit Sub
            Dim i As Integer = gATCFlightPlan.Route.FindIndex(Function(z) z.Identifier = mfwptLastSTARWpt.Identifier AndAlso Not z.Passed)

            If mfwptLastSTARWpt.Identifier <> gATCFlt.NextWaypoint.Identifier Then
                mfwptLastSTARWpt = gATCFlt.NextWaypoint
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedNextSTARWaypoint)
            End If
        Catch
        Finally
            mblnNextSTARWpt = False
        End Try
    End Sub

    Private mblnCheckingLastSTARWpt As Boolean
    ''' <summary>
    ''' The estimate is the time to the last STAR waypoint minus 20 s, stored before the visual
    ''' straight-in adjustment, which subtracts 60 s and so responds a minute earlier. It responds
    ''' under 70 s, when the waypoint is passed, or when that waypoint is next and its LocationType
    ''' is one of the listed codes.
    ''' </summary>
    Public Sub CheckReachedLastSTARWaypoint()
        Try
            If mblnCheckingLastSTARWpt Then Exit Sub
            If gATC.AssignedSTAR Is Nothing Then Exit Sub
            If gATC.AssignedSTAR.ActiveWaypoints Is Nothing Then Exit Sub
            If gATC.AssignedSTAR.ActiveWaypoints.Count = 0 Then Exit Sub
            mblnCheckingLastSTARWpt = True
            If LongHandledTriggers.Contains("PublishedHoldingPattern") Then Exit Sub
            If Not LongHandledTriggers.Contains("FirstSTARWaypoint") Then Exit Sub

            Dim LastWpt As FPWpt = gATC.AssignedSTAR.ActiveWaypoints.Last
            Dim sngTime As Single = gATCFlt.SecondsToWaypoint(LastWpt)
            mdictTriggerDistance(FlightTrigger.ReachedLastSTARWaypoint) = CType(sngTime - 20, Single)
            If gATC.AssignedApproach IsNot Nothing AndAlso gATC.AssignedApproach.Type = ApproachType.VisualStraightIn Then sngTime -= 60

            If sngTime < 70 OrElse LastWpt.Passed OrElse
                gATCFlt.NextWaypoint.Equals(LastWpt) AndAlso {13, 18, 22}.Contains(CInt(LastWpt.Tag.LocationType)) Then
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedLastSTARWaypoint)
            End If

        Catch
        Finally
            mblnCheckingLastSTARWpt = False
        End Try
    End Sub

    ''' <summary>
    ''' Responds on every pass while this trigger is active.
    ''' </summary>
    Public Sub CheckVectoredApproachStatus()

        gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.VectoredApproachStatusCheck)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Arrival near the first vectored approach waypoint, skipping an "app" placeholder, is
    ''' detected in three ways: within 1.3 turn radii; the second approach waypoint passed; or
    ''' within one radius plus the off-track distance with the next waypoint more than 90 degrees
    ''' off the nose. Nothing fires once the third waypoint is passed. Example: a radius of 0.8 +
    ''' 0.2 = 1.0 nm gives 1.3 nm.
    ''' </summary>
    Public Sub CheckReachedFirstVectoredApproachWaypoint()

        If LongHandledTriggers.Contains("ReachedFirstVectoredApprWpt") Then Exit Sub

        If gATCFlt.NextWaypoint Is Nothing Then Exit Sub

        '7/18/2014 changed because the TFC at KTIK was a little too far out
        Dim dblTurnRadius As Double = Math.Max(gATCFlt.TurnToWaypointRadius(gAcft.MagHeading, gAcft.GSKts) + 0.2, 0.5)

        Dim ptFirstWpt = IIf(gATC.AssignedApproach.ActiveWaypoints.First.Identifier.ToLower = "app", gATC.AssignedApproach.ActiveWaypoints.Item(1), gATC.AssignedApproach.ActiveWaypoints.First)
        'gattflt.DistanceTo may not resolve accurately, so use gattflt directlyp
        Dim dblDistToWpt = gAcft.GetDistanceToGeoPoint(ptFirstWpt.Position)

        If gATCFlt.NextWaypoint IsNot Nothing AndAlso gATCFlt.NextWaypoint.PreviousWaypoint IsNot Nothing Then
            ' The off-track distance is stored in a field, and only this method uses it.
            mdblDistOffTrack = CSng(Math.Abs(GetDistanceOffCourseNM(gATCFlt.NextWaypoint.PreviousWaypoint.Position, gATCFlt.NextWaypoint.Position, gAcft.Position)))
        Else
            mdblDistOffTrack = 0
        End If

        If dblDistToWpt <= dblTurnRadius * 1.3 _
        OrElse gATC.AssignedApproach.ActiveWaypoints(1).Passed _
        OrElse dblDistToWpt < dblTurnRadius + mdblDistOffTrack AndAlso gAcft.SizeOfTurn(gATCFlt.NextWaypoint.Position) > 90 Then
            If Not gATC.AssignedApproach.ActiveWaypoints(2).Passed Then
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedFirstVectoredApproachWaypoint)
            End If
        End If


    End Sub


    Private mblnCheckingLastVectoredApprWaypoint As Boolean

    ''' <summary>
    ''' After the first vectored waypoint, responds when within 0.3 of the second-to-last approach
    ''' waypoint with heading within 45 degrees of its track, until ReachedLastVectoredApprWpt is
    ''' marked.
    ''' </summary>
    Public Sub CheckReachedLastVectoredApproachWaypoint()
        Try
            If mblnCheckingLastVectoredApprWaypoint Then Exit Sub
            If gATC.AssignedApproach Is Nothing Then Exit Sub
            If gATC.AssignedApproach.ActiveWaypoints Is Nothing Then Exit Sub
            If gATC.AssignedApproach.ActiveWaypoints.Count < 3 Then Exit Sub
            mblnCheckingLastVectoredApprWaypoint = True
            If Not LongHandledTriggers.Contains("ReachedFirstVectoredApprWpt") Then Exit Sub
            If HandledTriggers.Contains("ReachedLastVectoredApprWpt") Then Exit Sub

            Dim intMax As Integer = gATC.AssignedApproach.ActiveWaypoints.Count
            If gAcft.GetDistanceToGeoPoint(gATC.AssignedApproach.ActiveWaypoints(intMax - 2).Position) < 0.3 AndAlso
                            Math.Abs(Geo.TurnToBearingDegrees(gAcft.MagHeading, gATC.AssignedApproach.ActiveWaypoints(intMax - 2).Track)) < 45 _
                            Then gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedLastVectoredApproachWaypoint)
        Catch
        Finally
            mblnCheckingLastVectoredApprWaypoint = False
        End Try
    End Sub

    Private mblnCheckingApprIAF As Boolean
    ''' <summary>
    ''' IAF call for approaches flown from a transition without a STAR, after half way; the marker
    ''' is added before the response, so it happens once.
    ''' </summary>
    Public Sub CheckReachedApproachIAF()
        If gATC.AssignedSTAR IsNot Nothing Then Exit Sub
        If gATC.AssignedApproach Is Nothing OrElse gATC.AssignedApproach.ApproachTransition Is Nothing Then Exit Sub
        If Not gPastHalfWayOnOutAndBack AndAlso Not IsPastHalfWayOnOutAndBack() Then Exit Sub
        If mblnCheckingApprIAF Then Exit Sub
        If LongHandledTriggers.Contains("ReachedIAF") Then Exit Sub
        If gATC.AssignedApproach.IAFWpt Is Nothing OrElse gATCFlt.NextWaypoint Is Nothing Then Exit Sub
        If LongHandledTriggers.Contains("InitialFix") Then Exit Sub 'this is the case when a plane is on the transition and there are multipe Wpts ahead of IAF
        mblnCheckingApprIAF = True
        Dim sngTime As Single = gATCFlt.SecondsToWaypoint(gATC.AssignedApproach.IAFWpt)
        'Several internally used waypoints are 2nm ahead of VectorStartPt() so increase the range by twice that many minutes
        '9/3/2011 added seconds to waypoint to handle the possibility that feeder leg fixes are further out than the 3000 key stroke max distance
        Dim sngLeadTime As Double = gVectorLegDistance / gAcft.GSKts * 3600 * 2
        ' The lead time is twice the seconds needed to fly gVectorLegDistance: 3 nm at 180 kt is
        ' 60 s, so the lead is 120 s.
        mdictTriggerDistance(FlightTrigger.ReachedApproachIAF) = sngTime
        If sngTime <= sngLeadTime Then
            LongHandledTriggers.Add("ReachedIAF")
            gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedApproachIAF)
        End If
        mblnCheckingApprIAF = False

    End Sub

    Private mblnCheckingApprInitialFix As Boolean

    ''' <summary>
    ''' Initial fix call; with a vectored approach it waits for ReachedFirstVectoredApprWpt.
    ''' </summary>
    Public Sub CheckReachedApproachInitialFix()
        If gATC.AssignedApproach Is Nothing OrElse (Not gPastHalfWayOnOutAndBack AndAlso Not IsPastHalfWayOnOutAndBack()) Then Exit Sub
        Try
            If gApproachIsVectored _
            AndAlso Not gATCFlt.State.LongHandledTriggers.Contains("ReachedFirstVectoredApprWpt") Then Exit Sub
            If mblnCheckingApprInitialFix Then Exit Sub
            If Not gPastHalfWayOnOutAndBack OrElse gATCFlightPlan Is Nothing Then Exit Sub 'we get a destination from this route after PJump is sets FltPlan
            If LongHandledTriggers.Contains("InitialFix") Then Exit Sub

            If gATC.AssignedApproach Is Nothing Then Exit Sub
            If gATC.AssignedApproach.InitialFixWpt Is Nothing Then Exit Sub 'this is probably VOR to RWy and there is no IAF
            If gATCFlt.NextWaypoint Is Nothing Then Exit Sub
            If LongHandledTriggers.Contains("ReachedInitialFix") Then Exit Sub
            mblnCheckingApprInitialFix = True
            ' Index of the last route waypoint with the initial fix's identifier; -1 means the fix
            ' is not in the route.
            Dim intPrevFixIdx As Integer = gATCFlightPlan.Route.FindLastIndex(Function(z) z.Identifier = gATC.AssignedApproach.InitialFixWpt.Identifier)
            Dim intPrevAlt As Integer = gATCFlightPlan.Route.FindLastIndex(Function(z) z.Passed)
            '5/27/2013 the extra 1 added below afterwe get the idx index of the first FixToAlt Wpt should take care of the case when
            'we get the ATC command direcr to the Initail Fix while flying a FollowMagCourseToAlt or Holding hold point right before an IAF
            Dim intCurrIdx As Integer = gATCFlightPlan.Route.IndexOf(gATCFlt.NextWaypoint, intPrevAlt + 1)
            If gATCFlt.NextWaypoint.Identifier = "App" Then intCurrIdx += 1

            ' Two cases count. In the first, the fix is in the route above index zero, is next,
            ' and is within GS/30 nm (two minutes, 8 nm at 240 kt) or three vector legs. In the
            ' second, the fix is absent, the runway is within 30 degrees of the nose and the
            ' destination is within 15. InitialFix is then marked, so this fires once.
            If (intPrevFixIdx > 0 AndAlso (gATCFlt.NextWaypoint.Identifier = gATC.AssignedApproach.InitialFixWpt.Identifier AndAlso (gAcft(gATC.AssignedApproach.InitialFixWpt.Position) < gAcft.GSKts / 30 OrElse gAcft(gATC.AssignedApproach.InitialFixWpt.Position) < gVectorLegDistance * 3))) _
            OrElse intPrevFixIdx = -1 AndAlso gAcft.SizeOfTurn(gAcft.GetBearingToFix(gATC.AssignedApproach.Runway.Position)) < 30 AndAlso gAcft(gATCFlt.DestinationAirport.Position) < 15 Then
                LongHandledTriggers.Add("InitialFix")
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedApproachInitialFix)
            End If
            ' A separate Sidestep response fires once when the fix is next and within GS/15 nm
            ' (four minutes, 16 nm at 240 kt) in EnRouteIFR or TODDescent. Once InitialFix is
            ' marked the method exits early, so this can happen only on the same pass or an
            ' earlier one.
            If intPrevFixIdx > 0 _
            AndAlso gATCFlt.NextWaypoint.Identifier = gATC.AssignedApproach.InitialFixWpt.Identifier _
            AndAlso gAcft(gATC.AssignedApproach.InitialFixWpt.Position) < gAcft.GSKts / 15 _
            AndAlso {FlightState.EnRouteIFR, FlightState.TODDescent}.Contains(gATCFlt.State.State) Then
                If Not gATCFlt.State.LongHandledTriggers.Contains("Sidestep") Then
                    gATCFlt.State.LongHandledTriggers.Add("Sidestep")
                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedApproachInitialFix)
                End If
            End If
        Catch
        Finally
            mblnCheckingApprInitialFix = False
        End Try
    End Sub

    ''' <summary>
    ''' After the first vectored waypoint, reports each next approach waypoint once.
    ''' </summary>
    Public Sub CheckReachedNextVectoredApproachWaypoint()
        If Not LongHandledTriggers.Contains("ReachedFirstVectoredApprWpt") Then Exit Sub
        If gATCFlt.NextWaypoint IsNot Nothing AndAlso (gATCFlt.NextWaypoint.Identifier = "App" _
        OrElse gATCFlt.NextWaypoint.Identifier.ToLower = "app") Then
            ' Side effect: an "App" placeholder as the next waypoint is skipped by advancing the
            ' flight's next waypoint.
            gATCFlt.SetNextWaypoint(gATCFlt.NextWaypoint.NextWaypoint)
        End If
        If gATCFlt.NextWaypoint IsNot Nothing AndAlso gATCFlt.NextWaypoint.Equals(mptReachedNextVectoredApconAlt) Then Exit Sub
        If HandledTriggers.Contains("ReachedNextVectoredApprWpt") Then Exit Sub
        If gATCFlt.NextWaypoint Is Nothing Then Exit Sub
        If gATC.AssignedApproach.ActiveWaypoints.FindIndex(Function(z) z.Identifier = gATCFlt.NextWaypoint.Identifier) > 0 Then
            Dim ptNext As FPWpt = gATCFlt.NextWaypoint
            Dim ptPrev As FPWpt = gATCFlt.NextWaypoint.PreviousWaypoint
            'This happens when the AssignedApproach Is a vector to a waypoint
            If ptNext.TrackDistance = 0 AndAlso ptPrev.TrackDistance > 0 Then
                ' Zero track distance on the next leg with a non-zero previous leg moves the
                ' measured segment back one waypoint, unless the previous identifier is the
                ' lower-case "app".
                If ptPrev.Identifier <> "app" Then
                    ptPrev = ptPrev.PreviousWaypoint
                    ptNext = ptNext.PreviousWaypoint
                End If
            End If

            'We're at the next approach wpt if we are within the turn radius plus the offcourse. distance of the bank
            Dim dblDistLandingPt As Double = 0.3
            ' The arrival distance is 0.3, or max(1.1 turn radii, 0.3) for overfly waypoints, plus
            ' the current cross-track distance.
            If gATCFlt.NextWaypoint.IsOverflyWaypoint Then
                dblDistLandingPt = Math.Max(gATCFlt.TurnToWaypointRadius(ptNext.Track, gAcft.GSKts) * 1.1, 0.3)
            End If
            dblDistLandingPt += Math.Abs(GetDistanceOffCourseNM(ptPrev.Position, ptNext.Position, gAcft.Position))
            Dim tempVar = gAcft.GetDistanceToGeoPoint(ptNext.Position)

            '8/11/2011 we're past the prev waypoint and the offcourse distance is too far out
            If ptNext.Passed OrElse
                PositionIsAbeamSegment(gAcft.Position, ptPrev, ptNext) AndAlso
                            tempVar < dblDistLandingPt OrElse
                PositionIsPastSegment(gAcft.Position, ptPrev, ptNext) _
            Then
                ' Fires when the waypoint is passed, when the aircraft is abeam and within that
                ' distance, or when it is past the segment. The waypoint is remembered, so it is
                ' not reported again even after HandledTriggers is cleared.
                mptReachedNextVectoredApconAlt = gATCFlt.NextWaypoint
                HandledTriggers.Add("ReachedNextVectoredApprWpt")
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedNextVectoredApproachWaypoint)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Responds once per ApproachDelayedDescent marker, removing the marker when gAcft's value for
    ''' ApproachDescentCalcPos reaches ApproachDescentDelayNM.
    ''' </summary>
    Public Sub CheckReachedApproachDelayedDescent()
        If gATCFlt.State.LongHandledTriggers.Contains("ApproachDelayedDescent") Then
            'Added so that we don't change AssignedAlt until we reach the point to prevent VFRFrequenceRelease triggers
            'from being processed
            '06/23/2011
            If gAcft(ApproachDescentCalcPos) >= ApproachDescentDelayNM Then
                'APPROACH DESCENDING TO 14000 has only been read on Approach
                Dim bln As Boolean = gATCFlt.State.LongHandledTriggers.Remove("ApproachDelayedDescent")
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedApproachDelayedDescent)
            End If

        End If
    End Sub
    Private mblnCheckingFirstApprWpt As Boolean
    ''' <summary>
    ''' Responds on each pass within max(5, GS/30) of the first approach waypoint (8 nm at 240 kt)
    ''' until FirstApproachWaypoint is marked.
    ''' </summary>
    Public Sub CheckReachedFirstApproachWaypoint()
        Try
            If mblnCheckingFirstApprWpt Then Exit Sub
            If gATC.AssignedApproach Is Nothing Then Exit Sub
            If gATC.AssignedApproach.ActiveWaypoints.Count = 0 Then Exit Sub

            mblnCheckingFirstApprWpt = True
            If LongHandledTriggers.Contains("FirstApproachWaypoint") Then Exit Sub

            Dim FirstApprWpt As FPWpt = gATC.AssignedApproach.ActiveWaypoints.Item(0)
            If FirstApprWpt.Identifier.ToLower = "app" OrElse FirstApprWpt.Identifier = "App" Then FirstApprWpt = gATC.AssignedApproach.ActiveWaypoints.Item(1)

            If gATCFlt.DistanceToWaypoint(FirstApprWpt) < Math.Max(5, gAcft.GSKts / 30) Then
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedFirstApproachWaypoint)
                Exit Sub
            End If
        Catch
        Finally
            mblnCheckingFirstApprWpt = False
        End Try
    End Sub

    ''' <summary>
    ''' Once airborne, takes the last manual-termination waypoint of the active SID; without one,
    ''' the pending field is set so the check idles.
    ''' </summary>
    Public Sub CheckReachedDepartureManualTermination()
        If gATCFlt.State.LongHandledTriggers.Contains("DepartureMT") Then Exit Sub
        If gAcft.OnGround Then Exit Sub
        If mfwptPendingDepMT Is Nothing Then
            If gATCFlightPlan.ActiveSIDPlan IsNot Nothing Then
                If gATCFlightPlan.ActiveSIDPlan.ActiveWaypoints.Any(Function(z) z.ManualTermination) Then
                    mfwptPendingDepMT = gATCFlightPlan.ActiveSIDPlan.ActiveWaypoints.FindLast(Function(z) z.ManualTermination)
                    GoTo SkipNext
                End If
            End If
            'we automatically go for the first fake dep. airport transition if there is no SID
            mfwptPendingDepMT = New FPWpt 'set this to nothing as a reset
        End If
SkipNext:
        If String.IsNullOrEmpty(mfwptPendingDepMT.Identifier) Then Exit Sub 'pathway shouldn't be null
        ' Seconds to go use at least 75 kt; for example, 0.2 at 100 kt is 7.2 s, under the 10 s
        ' threshold.
        Dim sngPathSeconds As Single = gAcft.Position(mfwptPendingDepMT.Position) / Math.Max(75, gAcft.GSKts) * 3600
        ' On a CF leg, a heading within 10 degrees of the leg course counts as reaching the
        ' waypoint.
        If TypeOf mfwptPendingDepMT.Tag Is TERP_Leg AndAlso CType(mfwptPendingDepMT.Tag, TERP_Leg).Type.Value = WaypointType.CF_CourseFromFix Then
            'use distance rather than time
            If Math.Abs(gAcft.MagHeading - CInt(CType(mfwptPendingDepMT.Tag, TERP_Leg).MagCourse.Value)) < 10 Then sngPathSeconds = 0
        End If
        ' After responding, the pending waypoint is replaced, so this fires once until Clear.
        If sngPathSeconds < 10 OrElse mfwptPendingDepMT.Passed Then
            'when all this occurs, try to see if there is an outbound path
            mfwptPendingDepMT = New FPWpt
            gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedDepartureManualTermination)
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Uses the same pending field as the departure check, taking the first manual-termination
    ''' waypoint of the STAR, or else of the approach. Seconds use at least 100 kt, and it responds
    ''' under 90 s; for example, 2.9 at 120 kt is 87 s.
    ''' </summary>
    Public Sub CheckReachedArrivalManualTermination()
        If mfwptPendingDepMT Is Nothing Then
            If gATCFlightPlan.ActiveSTARPlan IsNot Nothing AndAlso gATCFlightPlan.ActiveSTARPlan.ActiveWaypoints.Any(Function(z) z.ManualTermination) Then
                mfwptPendingDepMT = gATCFlightPlan.ActiveSTARPlan.ActiveWaypoints.Find(Function(z) z.ManualTermination)
                GoTo SkipNext
            End If
            If gATCFlightPlan.ActiveApproachPlan IsNot Nothing AndAlso gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints.Any(Function(z) z.ManualTermination) Then
                mfwptPendingDepMT = gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints.Find(Function(z) z.ManualTermination)
                GoTo SkipNext
            End If
            mfwptPendingDepMT = New FPWpt 'set this to nothing as a reset
        End If
SkipNext:
        If String.IsNullOrEmpty(mfwptPendingDepMT.Identifier) Then Exit Sub 'pathway shouldn't be null
        Dim sngPathSeconds As Single = gAcft.Position(mfwptPendingDepMT.Position) / Math.Max(100, gAcft.GSKts) * 3600
        If sngPathSeconds < 90 Then
            'when all this occurs, try to see if there is an outbound path
            mfwptPendingDepMT = New FPWpt
            gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedArrivalManualTermination)
            Exit Sub
        End If


    End Sub

    Private mblnCheckingNextApprWpt As Boolean
    ''' <summary>
    ''' Reports reaching the next approach waypoint once per state, before ReachedInitialFix and
    ''' never while ClearedForApproach.
    ''' </summary>
    Public Sub CheckReachedNextApproachWaypoint()
        If gATCFlt.NextWaypoint Is Nothing OrElse gATCFlt.NextWaypoint.SubsequentWaypoint Is Nothing OrElse gATCFlt.State.State = FlightState.ClearedForApproach Then Exit Sub
        Try
            If mblnCheckingNextApprWpt Then Exit Sub
            If LongHandledTriggers.Contains("ReachedInitialFix") Then Exit Sub
            If HandledTriggers.Contains("ReachedNextApprWpt") Then Exit Sub
            If gATC.AssignedApproach Is Nothing Then Exit Sub
            If gATCFlt.NextWaypoint Is Nothing Then Exit Sub
            mblnCheckingNextApprWpt = True

            Dim ptNext As FPWpt = gATCFlt.NextWaypoint
            Dim ptPrev As FPWpt = gATCFlt.NextWaypoint.PreviousWaypoint
            If ptNext.TrackDistance = 0 AndAlso ptPrev.TrackDistance > 0 Then
                ptPrev = ptPrev.PreviousWaypoint
                ptNext = ptNext.PreviousWaypoint
            End If

            ' The waypoint counts as reached when within 0.1, when passed, or when past the
            ' segment from it to its successor with a bank under 10 degrees.
            If gAcft.GetDistanceToGeoPoint(ptNext.Position) < 0.1 _
            OrElse ptNext.Passed _
            OrElse PositionIsPastSegment(gAcft.Position, ptNext, ptNext.SubsequentWaypoint) AndAlso Math.Abs(gAcft.BankAngle) < 10 _
        Then

                HandledTriggers.Add("ReachedNextApprWpt")
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedNextApproachWaypoint)
            End If
        Catch
        Finally
            mblnCheckingNextApprWpt = False
        End Try
    End Sub

    Private mblnCheckingLastApprowach As Boolean
    ''' <summary>
    ''' After FirstApproachWaypoint, responds within 0.3 of, or after passing, the second-to-last
    ''' approach waypoint; three active waypoints is the minimum accepted, and then that waypoint is
    ''' the middle one.
    ''' </summary>
    Public Sub CheckReachedLastApproachWaypoint()
        Try
            If mblnCheckingLastApprowach Then Exit Sub
            If gATC.AssignedApproach Is Nothing Then Exit Sub
            If gATC.AssignedApproach.ActiveWaypoints Is Nothing Then Exit Sub
            If gATC.AssignedApproach.ActiveWaypoints.Count < 3 Then Exit Sub
            mblnCheckingLastApprowach = True
            If Not LongHandledTriggers.Contains("FirstApproachWaypoint") Then Exit Sub
            If HandledTriggers.Contains("ReachedInitialFix") Then Exit Sub

            '7/23/2011 added because SimAuthor Acft like F14 at VDP 07  have just 3 Wpts in the approach and LDA doesn't FIX to the airport unlike TERPS
            If gAcft.GetDistanceToGeoPoint(gATC.AssignedApproach.ActiveWaypoints(gATC.AssignedApproach.ActiveWaypoints.Count - 2).Position) < 0.3 _
            OrElse gATC.AssignedApproach.ActiveWaypoints(gATC.AssignedApproach.ActiveWaypoints.Count - 2).Passed Then
                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedLastApproachWaypoint)
            End If
        Catch
        Finally
            mblnCheckingLastApprowach = False
        End Try
    End Sub

    Private mblnCheckingPast2MileFinal As Boolean
    ''' <summary>
    ''' Responds within 2.1 of the runway with heading within 30 degrees of the runway heading,
    ''' except for VFR pattern approaches. Once Reached2MileFinal is present, or for patterns, the
    ''' Else branch removes the marker beyond 2.1, so a new approach can trigger again.
    ''' </summary>
    Public Sub CheckReached2MileFinal()
        Try
            If mblnCheckingPast2MileFinal Then Exit Sub
            If gATC.AssignedRunway Is Nothing Then Exit Sub
            mblnCheckingPast2MileFinal = True
            'this trigger allows you to give a ControllerInstr like TURN LEFT OR RIGHT xxx to fix the initialfix that is currently off course
            'or TFC sds 12 o'clock within 1. If you miss the InitialFix trig, this will always be called when the plane is about to turn final to runway.

            'the idea of this trigger is to allow the ATC to tell you to go-around or something and remove the turn to final ActiveWaypoints

            If Not HandledTriggers.Contains("Reached2MileFinal") AndAlso gATC.AssignedApproach IsNot Nothing AndAlso Not ({ApproachType.VFRPattern, ApproachType.VFROverheadPattern}.Contains(gATC.AssignedApproach.Type)) Then
                If gAcft.GetDistanceToGeoPoint(gATC.AssignedRunway.Position) < 2.1 AndAlso Math.Abs(Geo.GetTurnToCourseDegrees(gAcft.MagHeading, CInt(gATC.AssignedRunway.Heading.Value))) < 30 Then
                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.Reached2MileFinal)
                    Exit Sub
                End If

            Else
                If gAcft.GetDistanceToGeoPoint(gATC.AssignedRunway.Position) > 2.1 Then
                    Dim bln As Boolean = HandledTriggers.Remove("Reached2MileFinal")
                End If
            End If


        Catch
        Finally
            mblnCheckingPast2MileFinal = False
        End Try
    End Sub

    Private mblnCheckingGADist As Boolean
    ''' <summary>
    ''' Same scheme for the go-around point: within gGoAroundDistance with heading within 20
    ''' degrees, and re-armed beyond 1 by removing Reached1MileFinal.
    ''' </summary>
    Public Sub CheckReachedGoAroundDistance()
        Try
            If mblnCheckingGADist Then Exit Sub
            If gATC.AssignedRunway Is Nothing Then Exit Sub
            mblnCheckingGADist = True
            If Not HandledTriggers.Contains("Reached1MileFinal") AndAlso gATC.AssignedApproach IsNot Nothing AndAlso Not ({ApproachType.VFRPattern, ApproachType.VFROverheadPattern}.Contains(gATC.AssignedApproach.Type)) Then
                If gAcft.GetDistanceToGeoPoint(gATC.AssignedRunway.Position) <= gGoAroundDistance Then
                    If Math.Abs(Geo.TurnToBearingDegrees(gAcft.MagHeading, gATC.AssignedRunway.Heading.Value)) < 20 Then
                        gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReachedFinalGoAroundDistance)
                        Exit Sub
                    End If
                End If
            Else
                If gAcft.GetDistanceToGeoPoint(gATC.AssignedRunway.Position) > 1 Then
                    Dim b As Boolean = HandledTriggers.Remove("Reached1MileFinal")
                End If
            End If
        Catch
        Finally
            mblnCheckingGADist = False
        End Try
    End Sub

    Private mblnCheckingDistOffEnRtState As Boolean

    ''' <summary>
    ''' While the aircraft is flagged off the en-route course, repeats OffEnRouteCourse when the
    ''' deviation grows past the last reported value, throttled by gOffCourseWarningInterval.
    ''' Otherwise it announces the return once within half of gAllowedCourseDeviation (0.5 nm for 1
    ''' nm) and clears the flag.
    ''' </summary>
    Public Sub CheckPendingReturnToCourse()

        Try
            If mblnCheckingDistOffEnRtState Then Exit Sub
            mblnCheckingDistOffEnRtState = True
            If Not IsOffEnrouteCourse Then Exit Sub
            Dim sngDistOff As Single = Math.Abs(gATCFlt.DistanceOffCourse)
            If Not gAutoLoadRecommendedProcedures AndAlso gGPSFlightPlan.ActiveApproachPlan Is Nothing AndAlso gATCFlightPlan.ActiveApproachPlan IsNot Nothing AndAlso (gATCFlt.NextWaypoint.Identifier = gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints.First.Identifier OrElse gATCFlt.NextWaypoint.Identifier = "App") _
              Then
                sngDistOff = CSng(Math.Abs(GetDistanceOffCourseNM(gATCFlt.NextWaypoint.PreviousWaypoint.Position, gGPSFlightPlan.Route.Last.Position, gAcft.Position)))
            End If
            If sngDistOff > mintOffCourseDistance AndAlso gAcft.BankAngle < 5 Then
                If Now.Subtract(TimeReportedOffCourse).TotalSeconds > gOffCourseWarningInterval Then
                    mintOffCourseDistance = sngDistOff
                    TimeReportedOffCourse = Now
                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.OffEnRouteCourse)
                    Exit Sub
                End If
            End If
            'if we have gone back on course
            If sngDistOff < gAllowedCourseDeviation / 2 Then
                HandledTriggers.Add("ReturnedToCourse")
                IsOffEnrouteCourse = False

                gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ReturnedToCourse)
            End If
        Catch
        Finally
            mblnCheckingDistOffEnRtState = False
        End Try
    End Sub

    Private mblnLanded As Boolean
    Private mintLandedCtr As Integer
    ''' <summary>
    ''' Touchdown is handled in two phases: the first pass on the ground adds Landed, and each later
    ''' pass counts up without rechecking OnGround. The sixth later pass removes the marker and
    ''' responds, and a state change clears HandledTriggers and restarts the sequence.
    ''' </summary>
    Public Sub CheckLandingTouchdown()
        Try
            If mblnLanded Then Exit Sub
            mblnLanded = True
            If Not HandledTriggers.Contains("Landed") Then
                If gAcft.OnGround Then

                    HandledTriggers.Add("Landed")
                    mintLandedCtr = 0

                End If
            Else
                mintLandedCtr += 1
                If mintLandedCtr > 5 Then
                    Dim x As Boolean = HandledTriggers.Remove("Landed")

                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.LandingTouchdown)
                    Exit Sub
                End If
            End If

        Catch
        Finally
            mblnLanded = False
        End Try
    End Sub

    ''' <summary>
    ''' The only effect is to point the flight at the approach's first active waypoint when it has
    ''' no next waypoint; it always returns False and leaves Rtn unchanged.
    ''' </summary>
    Public Function CheckPendingFirstVFRApproachWaypoint(ByRef Rtn As String) As Boolean
        Dim dblTurnRadius As Double = Math.Max(gATCFlt.TurnToWaypointRadius(gAcft.MagHeading, gAcft.IASKts), 0.5)
        If gATCFlt.NextWaypoint Is Nothing Then
            gATCFlt.NextWaypoint = gATC.AssignedApproach.ActiveWaypoints.First
        End If
        Return False
    End Function

End Class
