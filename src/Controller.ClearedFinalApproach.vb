' Builds the controller's spoken and displayed phrases for the approach phase of a flight. Each
' Sub appends spoken text to saytext and sets or extends display text in writetext, both passed
' ByRef. Most of them follow the same path: pick the airport (the Airport field first, otherwise
' the approach's airport), and possibly order a descent to the next waypoint's target altitude
' through CheckAssignedAltitude, with doingiapassign raised around that call. They then update
' gATCFlt.State.State, and when the airport has tower controllers they assign one and hand the
' pilot over with TransferPilotTo. The state written on one call gates what later calls say, so
' the clearance sentence is not repeated.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Windows.Forms
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

Partial Public Class Controller

    ''' <summary>
    ''' True only while CheckAssignedAltitude runs from one of these Subs; each Sub sets it just
    ''' before that call and clears it just after.
    ''' </summary>
    Private doingiapassign As Boolean
    ''' <summary>
    ''' Name of the method that ClearedFinalattributed looks up by reflection on this object's
    ''' runtime type.
    ''' </summary>
    Private cmdNextWaypoint As String

#Region "Cleared for final steps in an Approach, after vectoring, cruising or arriving"


    ''' <summary>
    ''' Moves the flight to ClearedForApproach unless it is already ClearedToLand. It orders a
    ''' descent when the next waypoint sits below the assigned altitude. At the initial fix it hands
    ''' over to the tower, but only if the current controller is not the tower and
    ''' AssignTowerController reports success.
    ''' </summary>
    Private Sub ClearedFinal(ByRef saytext As String, ByRef writetext As String)

        Trace.WriteLine("[CLEARED]" & Now.ToLongTimeString)

        Dim aTx As Airport
        If Not gATC.AssignedApproach Is Nothing Then
            If gATCFlt.State.State <> FlightState.ClearedToLand Then gATCFlt.State.State = FlightState.ClearedForApproach

            ' The Airport field takes precedence; the approach's own airport is used only when
            ' that field is Nothing.
            If Airport Is Nothing Then
                aTx = gATC.AssignedApproach.Airport
            Else
                aTx = Airport
            End If

            '*** If needed, only instruct to descend to the approach platform or IAF altitude if next Waypoint is the IAF
            If gATCFlt.NextWaypoint.TargetAltitude < gATC.AssignedAltitude Then
                ' No descent is issued toward the last active waypoint, so only earlier fixes
                ' trigger it. Example: a target of 3000 under an assigned 5000 gives a new
                ' assigned altitude of 3000.
                If gATCFlt.NextWaypoint IsNot gATC.AssignedApproach.ActiveWaypoints.Last Then
                    doingiapassign = True
                    gATC.NewAssignedAltitude = CInt(gATCFlt.NextWaypoint.TargetAltitude)
                    ' Altitudes above TransitionAltitude are converted to flight level form before
                    ' CheckAssignedAltitude phrases them.
                    If gATC.NewAssignedAltitude > TransitionAltitude Then gATC.NewAssignedAltitude = CInt(ConvertToFlightLevelAltitude(gATC.NewAssignedAltitude, True))
                    CheckAssignedAltitude(saytext, writetext, False, True, False)
                    doingiapassign = False
                End If
            End If

            ' Identity comparison: the handover applies only when the next waypoint is the very
            ' object held as the approach's initial fix.
            If gATC.AssignedApproach.InitialFixWpt Is gATCFlt.NextWaypoint Then
                If aTx.TowerControllers.Count > 0 Then
                    If Not ControllerIsTower() Then
                        ' On success, writetext is replaced rather than appended, so any display
                        ' text written earlier in this call is dropped.
                        If gATC.AssignTowerController(aTx) Then

                            saytext &= My.Resources.SentenceTransferFrequencyTo & gATC.SpokenAssignedFreq & My.Resources.StatementMonitor & CurrentAirportName(False)
                            writetext = My.Resources.SentenceTransferFrequencyTo & gATC.SpokenAssignedFreq
                            TransferPilotTo(ControllerCallsign, gATC.AssignedFreq)
                        End If

                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Acts only when the next waypoint is the first active waypoint. It puts the flight in
    ''' LandingPattern and speaks a shortest-direction turn from the current magnetic heading to the
    ''' assigned heading. It may also descend, then either hands over to the tower with the expected
    ''' pattern direction or tells the pilot to call the tower.
    ''' </summary>
    Private Sub ClearedApproachContact(ByRef saytext As String, ByRef writetext As String)

        Trace.WriteLine("[CLEARED]" & Now.ToLongTimeString)

        If Not gATC.AssignedApproach Is Nothing Then
            '*** Only applies to approaches
            If gATCFlt.NextWaypoint Is gATC.AssignedApproach.ActiveWaypoints.First Then

                '*** State must be STARArrival or we would not be here
                gATCFlt.State.State = FlightState.LandingPattern

                Dim aTx As Airport
                If Airport Is Nothing Then
                    aTx = gATC.AssignedApproach.Airport
                Else
                    aTx = Airport
                End If

                '*** We are close to the IAF or we won't be called
                '*** Turn towards the IAF but do not assign a heading restriction
                saytext &= SpokenTurnToFix(gAcft.MagHeading, gATC.AssignedHeading, TurnDirection.ShortestTurn)

                '*** If needed, only instruct to descend to IAF/FAF altitude if next Waypoint is the IAF/FAF
                '*** If the FAF was assigned, the IAF was overflown, so the Next Waypoint is the FAF at this point
                If gATCFlt.NextWaypoint.TargetAltitude < gATC.AssignedAltitude Then
                    doingiapassign = True
                    ' Unlike ClearedFinal, there is no flight-level conversion here and no
                    ' last-waypoint check.
                    gATC.NewAssignedAltitude = CInt(gATCFlt.NextWaypoint.TargetAltitude)
                    CheckAssignedAltitude(saytext, writetext, False, True, False)
                    doingiapassign = False
                End If

                '*** Change frequencies if tower is online
                '*** Watch for situation where multile aircraft are on same frequency
                If aTx.TowerControllers.Count > 0 Then
                    ' The returned success flag is ignored; whether a handover happens depends
                    ' only on ControllerIsTower.
                    gATC.AssignTowerController(aTx)
                    If Not ControllerIsTower() Then
                        saytext &= My.Resources.SentenceTransferFrequencyTo & gATC.SpokenAssignedFreq & My.Resources.StringExpecting & gATC.AssignedApproach.Runway.CurrentPatternDirection & My.Resources.StatementPattern & CurrentAirportName(False)
                        writetext = My.Resources.SentenceTransferFrequencyTo & gATC.SpokenAssignedFreq
                        TransferPilotTo(ControllerCallsign, gATC.AssignedFreq)
                        ' Returning here skips the pattern-only phrase and the calling-the-tower
                        ' sentence below.
                        Return
                    End If
                    ' Already talking to the tower: only the expected pattern direction is given,
                    ' both spoken and displayed.
                    saytext &= My.Resources.StringExpecting & gATC.AssignedApproach.Runway.CurrentPatternDirection & My.Resources.StatementPattern
                    writetext = My.Resources.StringExpecting & gATC.AssignedApproach.Runway.CurrentPatternDirection & My.Resources.StatementPattern
                    Return
                End If
                ' Reached only when the airport has no tower controllers; writetext is left
                ' unchanged on this path.
                saytext &= My.Resources.StatementCallingtheTower & SpokenCurrentAirportName(Airport) & My.Resources.StatementMonitor & CurrentAirportName(False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Does nothing once the flight is ClearedToLand or when the next waypoint is not the first
    ''' active waypoint. The clearance sentence is spoken only on the call that moves the state to
    ''' ClearedForApproach. Here writetext is extended with &amp;= rather than replaced.
    ''' </summary>
    Private Sub ClearedForApproach(ByRef saytext As String, ByRef writetext As String)

        Trace.WriteLine("[CLEARED]" & Now.ToLongTimeString)

        If Not gATC.AssignedApproach Is Nothing Then
            If gATCFlt.State.State <> FlightState.ClearedToLand Then
                If gATCFlt.NextWaypoint Is gATC.AssignedApproach.ActiveWaypoints.First Then
                    '*** At this time, no instructions are given in the STARArrival state	
                    Dim aTx As Airport
                    If Airport Is Nothing Then
                        aTx = gATC.AssignedApproach.Airport
                    Else
                        aTx = Airport
                    End If

                    ' The first call changes the state and speaks the clearance; later calls see
                    ' ClearedForApproach and skip straight to the tower handling.
                    If gATCFlt.State.State <> FlightState.ClearedForApproach Then
                        gATCFlt.State.State = FlightState.ClearedForApproach
                        '*** Say we cleared and verify runway
                        saytext &= My.Resources.StatementCleared & gATC.SpokenAssignedRunway
                        writetext = My.Resources.StatementCleared & gATC.SpokenAssignedRunway
                    End If

                    '*** Change frequencies if tower is online, and watch for situation 
                    '*** where multile aircraft are on same frequency
                    If Object.ReferenceEquals(gATC.AssignedApproach.InitialFixWpt, gATCFlt.NextWaypoint) Then
                        ' The handover needs the next waypoint to be both the first active
                        ' waypoint and the initial fix.
                        If aTx.TowerControllers.Count > 0 Then
                            gATC.AssignTowerController(aTx)
                            If Not ControllerIsTower() Then
                                saytext &= My.Resources.SentenceTransferFrequencyTo & gATC.SpokenAssignedFreq & My.Resources.StatementMonitor & CurrentAirportName(False)
                                writetext &= My.Resources.SentenceTransferFrequencyTo & gATC.SpokenAssignedFreq
                                TransferPilotTo(ControllerCallsign, gATC.AssignedFreq)
                                Return
                            End If
                            ' Already on the tower frequency: only the monitor phrase is added and
                            ' writetext is untouched.
                            saytext &= My.Resources.StatementMonitor
                            Return
                        End If
                        ' No tower controllers at the airport, so the pilot is told to call the
                        ' tower instead of being transferred.
                        saytext &= My.Resources.StatementCallingtheTower & SpokenCurrentAirportName(Airport) & My.Resources.StatementMonitor & CurrentAirportName(False)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Issues the final approach clearance with the runway, any approach transition and a
    ''' call-tower phrase. It records "Clearedfinal" in LongHandledTriggers and hands over to the
    ''' tower at the initial fix. The descent check runs before the state is set. On a first call
    ''' from, say, LandingPattern, both the descent and the clearance are given. On a second call
    ''' the state is ClearedForApproach, so both are skipped.
    ''' </summary>
    Private Sub ClearedFinalApproach(ByRef saytext As String, ByRef writetext As String)

        Trace.WriteLine("[CLEARED]" & Now.ToLongTimeString)

        Dim aTx As Airport
        If Not gATC.AssignedApproach Is Nothing Then
            If Airport Is Nothing Then
                aTx = gATC.AssignedApproach.Airport
            Else
                aTx = Airport
            End If

            ' The descent is skipped while the flight is in STARArrival or already
            ' ClearedForApproach; every other state allows it.
            If ({FlightState.STARArrival, FlightState.ClearedForApproach}).Contains(gATCFlt.State.State) = False Then
                '*** Only applies to approaches
                If gATC.AssignedApproach IsNot Nothing Then
                    '*** If needed, only instruct to descend to the approach platform or IAF altitude if next Waypoint is the IAF
                    If gATCFlt.NextWaypoint.TargetAltitude < gATC.AssignedAltitude Then
                        If gATCFlt.NextWaypoint IsNot gATC.AssignedApproach.ActiveWaypoints.Last Then
                            doingiapassign = True
                            gATC.NewAssignedAltitude = CInt(gATCFlt.NextWaypoint.TargetAltitude)
                            If gATC.NewAssignedAltitude > TransitionAltitude Then gATC.NewAssignedAltitude = CInt(ConvertToFlightLevelAltitude(gATC.NewAssignedAltitude, True))
                            CheckAssignedAltitude(saytext, writetext, False, True, False)
                            doingiapassign = False
                        End If
                    End If
                End If
            End If


            If gATCFlt.State.State <> FlightState.ClearedForApproach Then
                '*** Say we cleared and verify runway
                saytext &= My.Resources.StatementCleared & gATC.SpokenAssignedRunway
                writetext = My.Resources.StatementCleared & gATC.SpokenAssignedRunway & "."

                gATCFlt.State.State = FlightState.ClearedForApproach

                '*** Tell transition if any
                If Not gATC.AssignedApproach.ApproachTransition Is Nothing Then
                    ' The transition name is added to both outputs only when the approach has a
                    ' transition object.
                    saytext &= My.Resources.StringTurnTo & gATC.AssignedApproach.ApproachTransitionName & "."
                    writetext &= My.Resources.StringTurnTo & gATC.AssignedApproach.ApproachTransitionName & "."
                End If

                saytext &= My.Resources.StatementCallTower
                ' Records the handled trigger under the literal name "Clearedfinal"; the same name
                ' is used by ClearedFinalApproachContact.
                gATCFlt.State.LongHandledTriggers.Add("Clearedfinal")
            End If

            '*** Change frequencies if tower is online, and watch for situation 
            '*** where multiple aircraft are on same frequency					
            If Object.ReferenceEquals(gATC.AssignedApproach.InitialFixWpt, gATCFlt.NextWaypoint) Then

                If aTx.TowerControllers.Count > 0 Then
                    Dim isAssigned As Boolean = gATC.AssignTowerController(aTx)

                    '*** Watch for situation where multile aircraft are on same frequency
                    If Not ControllerIsTower() Then
                        saytext &= My.Resources.StatementCallTowerOn & gATC.SpokenAssignedFreq & My.Resources.StatementMonitor & CurrentAirportName(False)
                        writetext &= My.Resources.SentenceTransferFrequencyTo & gATC.SpokenAssignedFreq & "."
                        TransferPilotTo(ControllerCallsign, gATC.AssignedFreq)
                        Return
                    End If

                    ' Already with the tower: the clearance is spoken again with "tower will
                    ' advise", and writetext is replaced by the bare clearance.
                    saytext &= My.Resources.StatementCleared & gATC.SpokenAssignedRunway & " tower will advise."
                    writetext = My.Resources.StatementCleared & gATC.SpokenAssignedRunway & "."
                    gATCFlt.State.LongHandledTriggers.Add("Clearedfinal")
                End If
            End If

        End If
    End Sub

#End Region


#Region "Do not contact the tower here unless it is not us"

    ''' <summary>
    ''' Same flow as ClearedFinalApproach, but the clearance and the call-tower phrase are spoken in
    ''' one sentence and no transition is named. The handover here depends on
    ''' AssignTowerController's result rather than on ControllerIsTower. A failed assignment falls
    ''' through to the "tower will advise" clearance.
    ''' </summary>
    Private Sub ClearedFinalApproachContact(ByRef saytext As String, ByRef writetext As String)

        Trace.WriteLine("[CLEARED FINAL]" & Now.ToLongTimeString)

        Dim aTx As Airport
        If Not gATC.AssignedApproach Is Nothing Then
            If Airport Is Nothing Then
                aTx = gATC.AssignedApproach.Airport
            Else
                aTx = Airport
            End If


            If ({FlightState.STARArrival, FlightState.ClearedForApproach}).Contains(gATCFlt.State.State) = False Then
                '*** Only applies to approaches
                If gATC.AssignedApproach IsNot Nothing Then
                    '*** If needed, only instruct to descend to the approach platform or IAF altitude if next Waypoint is the IAF
                    If gATCFlt.NextWaypoint.TargetAltitude < gATC.AssignedAltitude Then
                        If gATCFlt.NextWaypoint IsNot gATC.AssignedApproach.ActiveWaypoints.Last Then
                            doingiapassign = True
                            gATC.NewAssignedAltitude = CInt(gATCFlt.NextWaypoint.TargetAltitude)
                            If gATC.NewAssignedAltitude > TransitionAltitude Then gATC.NewAssignedAltitude = CInt(ConvertToFlightLevelAltitude(gATC.NewAssignedAltitude, True))
                            CheckAssignedAltitude(saytext, writetext, False, True, False)
                            doingiapassign = False
                        End If
                    End If
                End If
            End If

            ' Trigger and state are written together, so a repeated call neither re-speaks nor
            ' re-records the clearance here.
            If gATCFlt.State.State <> FlightState.ClearedForApproach Then

                '*** Say we cleared and verify runway
                saytext &= My.Resources.StatementCleared & gATC.SpokenAssignedRunway & My.Resources.StatementCallTower
                writetext = My.Resources.StatementCleared & gATC.SpokenAssignedRunway & "."

                gATCFlt.State.LongHandledTriggers.Add("Clearedfinal")

                gATCFlt.State.State = FlightState.ClearedForApproach
            End If

            '*** Change frequencies if tower is online, and watch for situation 
            '*** where multile aircraft are on same frequency
            If Object.ReferenceEquals(gATC.AssignedApproach.InitialFixWpt, gATCFlt.NextWaypoint) Then
                If aTx.TowerControllers.Count > 0 Then
                    If gATC.AssignTowerController(aTx) Then
                        saytext &= My.Resources.StatementCallTowerOn & gATC.SpokenAssignedFreq & My.Resources.StatementMonitor & CurrentAirportName(False)
                        writetext &= My.Resources.SentenceTransferFrequencyTo & gATC.SpokenAssignedFreq & "."
                        TransferPilotTo(ControllerCallsign, gATC.AssignedFreq)
                        Return
                    End If
                    saytext &= My.Resources.StatementCleared & gATC.SpokenAssignedRunway & " tower will advise."
                    writetext = My.Resources.StatementCleared & gATC.SpokenAssignedRunway & "."
                    gATCFlt.State.LongHandledTriggers.Add("Clearedfinal")
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Dispatches by reflection to the method named in cmdNextWaypoint, passing saytext and
    ''' writetext in an object array. Type.GetMethod with a bare name finds public methods only, so
    ''' the private Subs in this class cannot be reached this way. The invoked method's return
    ''' value, converted with CStr, replaces saytext. writetext is passed ByVal, so nothing written
    ''' to it reaches the caller.
    ''' </summary>
    Private Sub ClearedFinalattributed(ByRef saytext As String, writetext As String)

        Trace.WriteLine("[CLEARED]" & Now.ToLongTimeString)
        Dim mInfo As Reflection.MethodInfo = Me.[GetType].GetMethod(cmdNextWaypoint)
        If mInfo IsNot Nothing Then
            saytext = CStr(mInfo.Invoke(Me, New Object() {saytext, writetext}))
        End If

    End Sub

#End Region


End Class
