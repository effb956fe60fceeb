' Keeps a flight plan's arrival setup, per-waypoint speeds and altitudes, and saved form in step,
' and makes copies of it. ValidateIFRArrivalSetup works on the global ATC plan and ATC state
' rather than on Me. It picks the approach, runway and STAR, revalidates that plan and builds the
' clearance phrase, then marks the related triggers. The segment routines fill each waypoint's leg
' distance, track and target speed from its neighbours, and ValidateRouteSegments also derives the
' minimum safe and target cruise altitudes. Save and ToXMLString copy the plan into a
' SerializableFltPlan and XML-serialize it, and GetCloneRoute builds a second FltPlan from the
' same data.
Imports System.Math
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

Partial Public Class FltPlan
    Private _CruiseGSpeed As Single
    Private _PlanETE As TimeSpan
    Private _PlanDistance As Single
    ''' <summary>
    ''' Highest MinSafeAltitude found among the named, non-arc route waypoints, written only by
    ''' ValidateRouteSegments.
    ''' </summary>
    Private _MinSafeAltitude As Integer
    ''' <summary>
    ''' Written by ValidateRouteSegments (highest waypoint target altitude when no cruise altitude
    ''' is set, or a bearing-based altitude when cruise is below the minimum safe altitude) and by
    ''' GetCloneRoute.
    ''' </summary>
    Private _TargetCruiseAltitude As Integer

    ''' <summary>
    ''' Acts only when the global ATC plan exists, has a destination, is not VFR, and the flight is
    ''' not in a VFR state. It ends by adding the ATCInboundSelectAltitude long-handled trigger and
    ''' removing SetUpATCArrivalRunway from the handled triggers.
    ''' </summary>
    Public Sub ValidateIFRArrivalSetup()
        ' speechText collects the spoken clearance. fullSpeechText gets the same fragments except
        ' the trailing " approach at" airport part, and some branches reset it instead of
        ' appending to it.
        Dim speechText As String
        Dim fullSpeechText As String

        If gATCFlightPlan IsNot Nothing Then
            Dim Arr As Airport = Nothing
            If gATCFlightPlan.DestinationAirport IsNot Nothing Then
                Arr = gATCFlightPlan.DestinationAirport
                If gATCFlightPlan.Type <> FlightPlanType.VFR Then
                    ' An IFR-type plan is still left alone while the flight state is one of the
                    ' three VFR phases listed.
                    If Not New FlightState() {FlightState.DepartureVFR, FlightState.EnRouteVFR, FlightState.EnRouteVFRFlightFollow}.Contains(gATCFlt.State.State) Then
                        Dim STARIAF As FPWpt = Nothing

                        ' Runway and approach selection happens only for plain IFR plans; other
                        ' non-VFR types go straight to validation and speech.
                        If gATCFlightPlan.Type = FlightPlanType.IFR Then

                            ' With no arrival runways set up yet, the destination is prepared
                            ' first. When the pilot must pick, the runway comes from the approach,
                            ' then the STAR, then the GPS plan's active arrival runway.
                            If gATCFlightPlan.DestinationAirport.ArrivalRunways.Count = 0 Then
                                If gForcePilotRunwaySelect Then
                                    Dim TargetRunway As String
                                    If gATCFlightPlan.ActiveApproachPlan IsNot Nothing Then
                                        TargetRunway = gATCFlightPlan.ActiveApproachPlan.RunwayName
                                    ElseIf gATCFlightPlan.ActiveSTARPlan IsNot Nothing Then
                                        TargetRunway = gATCFlightPlan.ActiveSTARPlan.RunwayName
                                    Else
                                        TargetRunway = gGPSFlightPlan.DestinationAirport.ActiveArrivalRunway.Name
                                    End If
                                    Dim result = gATCFlightPlan.DestinationAirport.SetUpForArrival(gATCFlightPlan, False, True, TargetRunway, True, "")
                                Else
                                    Dim result = gATCFlightPlan.DestinationAirport.SetUpForArrival(gATCFlightPlan, False, True, "", True, "")
                                End If
                            End If

                            ' The plan's own approach is kept when randomizing is off and either
                            ' some runway is flagged NoAutoSelect or the active arrival runway
                            ' matches the approach's runway. Assigned and planned ATC fields are
                            ' then set to the same objects.
                            If gATCFlightPlan.ActiveApproachPlan IsNot Nothing AndAlso Not gRandomizeSIDsSTARs AndAlso (gATCFlightPlan.DestinationAirport.ArrivalRunways.Any(Function(RW) RW.NoAutoSelect = True) OrElse gATCFlightPlan.DestinationAirport.ActiveArrivalRunway.Name = gATCFlightPlan.ActiveApproachPlan.RunwayName) Then
                                gATC.AssignedApproach = gATCFlightPlan.ActiveApproachPlan
                                gATC.AssignedRunway = gATCFlightPlan.ActiveApproachPlan.Runway
                                gATC.AssignedSTAR = gATCFlightPlan.ActiveSTARPlan
                                gATC.PlannedSTAR = gATC.AssignedSTAR
                                gATC.PlannedApproach = gATC.AssignedApproach
                                gATC.PlannedArrivalRunway = gATC.AssignedRunway

                            Else
                                ' The first argument is True when ATC does not assign STARs. The
                                ' call passes False only when auto-loading is off and the GPS plan
                                ' has no approach. No call is made while the arrival runway is
                                ' changing unless that first case applies.
                                If Not gAutoLoadRecommendedProcedures AndAlso gGPSFlightPlan.ActiveApproachPlan Is Nothing Then
                                    gATCListener.ATCController.SetUpIFRArrivalAsync(Not gATCAssignsSTARs, False, "")
                                ElseIf Not gArrivalRunwayChanging Then
                                    gATCListener.ATCController.SetUpIFRArrivalAsync(Not gATCAssignsSTARs, True, "")
                                End If

                                ' AssignedApproach may still be Nothing at this point, so it falls
                                ' back to the plan's approach and then to the airport's
                                ' recommended approach.
                                If gATC.AssignedApproach Is Nothing Then
                                    If gATCFlightPlan.ActiveApproachPlan IsNot Nothing Then
                                        gATC.AssignedApproach = gATCFlightPlan.ActiveApproachPlan
                                    ElseIf gATC.AssignedApproach Is Nothing Then
                                        gATC.AssignedApproach = Arr.RecommendedApproachPlan
                                    End If
                                End If

                                ' The runway follows the approach. If there is no approach, the
                                ' airport's active arrival runway is used. If neither exists,
                                ' AssignedRunway keeps its previous value.
                                If gATC.AssignedApproach IsNot Nothing Then
                                    gATC.AssignedRunway = gATC.AssignedApproach.Runway
                                ElseIf Arr.ActiveArrivalRunway IsNot Nothing Then
                                    gATC.AssignedRunway = Arr.ActiveArrivalRunway
                                End If
                            End If

                        End If
                        'go ahead and calculate the V/S to the field if there is a STAR or making a Pilot Request
                        gATCFlightPlan.Validate(True, gAcft.GSKts, False)
                        ' Validation runs before the vector start point is set, and VectorStartWpt
                        ' is read below to choose between "for vectors" and "for the".
                        gATCFlightPlan.SetVectorStartPoint(False)

                        'Set up the transition speech
                        If gATC.AssignedSTAR IsNot Nothing Then
                            ' The STAR's first active waypoint is kept as the entry fix for a
                            ' possible direct-to suggestion further down.
                            STARIAF = gATC.AssignedSTAR.ActiveWaypoints.First
                            Trace.WriteLine("Setting New Altitude to ")
                            ' The STAR phrase is added only while ATCInboundSelectAltitude is not
                            ' yet in the long-handled triggers, and this method adds that trigger
                            ' at its end.
                            If Not gATCFlt.State.LongHandledTriggers.Contains("ATCInboundSelectAltitude") Then
                                speechText = speechText & " on the " & gATC.AssignedSTAR.SpokenName & "."
                                fullSpeechText = " on the " & gATC.AssignedSTAR.SpokenName & "."

                                If Not String.IsNullOrEmpty(gATC.AssignedSTAR.EnrouteTransitionName) Then
                                    If gATCFlightPlan.ActiveSTARPlan IsNot Nothing Then
                                        'in case where the STAR is the only route in the flight plan, AssignedSTAR will be what will be flown
                                        If gATCFlightPlan.ActiveSTARPlan.ActiveWaypoints.First.Identifier = gATC.AssignedSTAR.EnrouteTransitionName Then
                                            speechText = speechText & ", via " & gATC.AssignedSTAR.EnrouteTransitionName & ","
                                            fullSpeechText = fullSpeechText & ", via " & gATC.AssignedSTAR.EnrouteTransitionName & ","
                                        End If
                                    End If
                                End If
                            End If

                            If gATC.AssignedApproach IsNot Nothing Then
                                If gATCFlightPlan.VectorStartWpt IsNot Nothing Then
                                    speechText = speechText & ", for vectors "
                                    fullSpeechText = fullSpeechText & ", for vectors "
                                Else
                                    speechText = speechText & ", for the "
                                    fullSpeechText = fullSpeechText & ", for the "
                                End If
                                speechText = speechText & gATC.AssignedApproach.SpokenName & " " & gATC.AssignedApproach.Runway.SpokenName
                                fullSpeechText = fullSpeechText & gATC.AssignedApproach.SpokenName & " " & gATC.AssignedApproach.Runway.SpokenName
                                If gATC.AssignedApproach.ApproachTransition IsNot Nothing Then
                                    speechText = speechText & ", via " & gATC.AssignedApproach.ApproachTransitionName & ","
                                    fullSpeechText = fullSpeechText & ", via " & gATC.AssignedApproach.ApproachTransitionName & ","
                                End If
                                speechText = speechText & " approach at " & gATC.AssignedApproach.Airport.SpokenName & ""
                            End If


                            ' The route's TOD waypoint is compared by route position against the
                            ' STAR entry fix.
                            Dim destWpt = gATCFlightPlan.TODWaypoint
                            If gATCFlt.State.State <> FlightState.STARDescent Then
                                ' A direct-to is considered only outside STAR descent, and only
                                ' when the STAR entry differs from the approach's first waypoint.
                                If STARIAF IsNot Nothing AndAlso STARIAF.Identifier <> gATC.AssignedApproach.ActiveWaypoints.First.Identifier Then
                                    Dim StarIAFIdx As Integer = gATCFlightPlan.Route.IndexOf(STARIAF)
                                    Dim destWptIdx As Integer = gATCFlightPlan.Route.IndexOf(destWpt)
                                    ' If the STAR entry sits at or after the TOD waypoint, no
                                    ' direct-to is offered. For example, TOD at index 5 and STAR
                                    ' entry at index 7 only marks the trigger. A TOD index of 0 or
                                    ' -1 (not found) goes to the Else branch.
                                    If destWptIdx > 0 AndAlso StarIAFIdx >= destWptIdx Then
                                        gATCFlt.State.LongHandledTriggers.Add("ATCInboundSelectAltitude")
                                    Else
                                        If Not gAutoLoadRecommendedProcedures Then
                                            ' The suggestion is made only when the TOD waypoint is
                                            ' the destination airport itself.
                                            If destWpt.Identifier = gATCFlightPlan.DestinationAirportICAOCode Then
                                                If gATCFlightPlan.ActiveSTARPlan Is Nothing Then
                                                    gATCFlightPlan.ActiveSTARPlan = gATC.AssignedSTAR
                                                End If
                                                If gATCFlightPlan.ActiveSTARPlan.Equals(gATC.AssignedSTAR) Then  'this is a safety check to keep the ATCsuggestion from separating from the actual flight plan
                                                    ' The magnetic heading is true bearing minus the
                                                    ' fix's MagVar. For example, a true bearing of 95
                                                    ' and MagVar 5 give 90.
                                                    gATC.NewAssignedHeading = CInt(gAcft.Position.BearingToTrue(STARIAF.Position) - STARIAF.MagVar)
                                                    Dim turnAngle As Integer = gAcft.TurnToPosition(STARIAF.Position)
                                                    ' The wait is the larger of the configured pause and
                                                    ' half the turn size. For example, a 90 degree turn
                                                    ' with a 30 second pause waits 45 seconds, and a -40
                                                    ' degree turn waits 30 seconds.
                                                    gATCFlt.State.StartDirectToWait(CInt(Max(CDbl(gDirectToPauseSeconds), Abs(turnAngle / 2))))
                                                    speechText = speechText & " after suggested direct to " & gATC.AssignedSTAR.ActiveWaypoints.First.Name & " turning "
                                                    fullSpeechText = fullSpeechText & " after suggested direct to " & gATC.AssignedSTAR.ActiveWaypoints.First.Name & " turning "
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            ' Revalidated because ActiveSTARPlan may have just been assigned
                            ' above.
                            gATCFlightPlan.Validate(True, gAcft.GSKts, False)
                        Else
                            ' Without a STAR, the approach phrase is built only in enroute or
                            ' departure IFR states, or while the runway is changing.
                            If gATC.AssignedApproach IsNot Nothing Then
                                If New FlightState() {FlightState.EnRouteIFR, FlightState.DepartureIFR}.Contains(gATCFlt.State.State) OrElse gArrivalRunwayChanging Then
                                    gATCFlt.State.LongHandledTriggers.Add("ATCInboundSelectAltitude")
                                    ' For a vectored approach, the approach object's
                                    ' ApproachTransition is cleared and the flight is flagged to
                                    ' wait for the vector start.
                                    If gApproachIsVectored Then
                                        Dim AsgdRWY As Runway = gATC.AssignedApproach.Runway
                                        Trace.WriteLine("Assigning Runway " & AsgdRWY.Name & " for Vectored Approach " & gATC.AssignedApproach.FullName)
                                        speechText = speechText & ", for vectors for the " & gATC.AssignedApproach.SpokenName & " " & gATC.AssignedApproach.Runway.SpokenName
                                        fullSpeechText = ", for vectors for the " & gATC.AssignedApproach.SpokenName & " " & gATC.AssignedApproach.Runway.SpokenName
                                        speechText = speechText & " approach at " & gATC.AssignedApproach.Airport.SpokenName
                                        gATCFlt.IsAwaitingVectorStart = True
                                        gATC.AssignedApproach.ApproachTransition = Nothing
                                    Else
                                        speechText = speechText & " on the " & gATC.AssignedApproach.SpokenName & " " & gATC.AssignedApproach.Runway.SpokenName
                                        fullSpeechText = " on the " & gATC.AssignedApproach.SpokenName & " " & gATC.AssignedApproach.Runway.SpokenName
                                        If gATC.AssignedApproach.ApproachTransition IsNot Nothing Then
                                            speechText = speechText & ", via " & gATC.AssignedApproach.ApproachTransitionName & ","
                                            fullSpeechText = fullSpeechText & ", via " & gATC.AssignedApproach.ApproachTransitionName & ","
                                        End If
                                        speechText = speechText & " approach at " & gATC.AssignedApproach.Airport.SpokenName
                                    End If
                                End If
                            End If
                        End If

                        ' Added whichever branch ran, so the STAR phrasing above is skipped on
                        ' later calls.
                        gATCFlt.State.LongHandledTriggers.Add("ATCInboundSelectAltitude")
                        Dim Rmv = gATCFlt.State.HandledTriggers.Remove("SetUpATCArrivalRunway")
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Starts at index 1, so the first waypoint keeps its values. Each later waypoint gets the
    ''' distance from its predecessor (through its default indexed member) and the magnetic course
    ''' using its own MagVar. A route of 0 or 1 waypoints is left unchanged.
    ''' </summary>
    Public Sub CalcRouteSegmentTrackandDistances()

        Dim rtept As FPWpt
        Dim prevrtpt As FPWpt
        For seg = 1 To Me.Route.Count - 1
            rtept = Me.Route(seg)
            prevrtpt = Me.Route(seg - 1)
            rtept.TrackDistance = rtept(prevrtpt.Position)
            rtept.Track = Geo.GetMagneticCourseDegrees(prevrtpt.Position, rtept.Position, rtept.MagVar)
        Next

    End Sub

    ''' <summary>
    ''' Same leg distance pass as CalcRouteSegmentTrackandDistances, but Track is left unchanged.
    ''' </summary>
    Public Sub CalcRouteSegmentDistances()

        Dim rtept As FPWpt
        Dim prevrtpt As FPWpt
        For seg = 1 To Me.Route.Count - 1
            rtept = Me.Route(seg)
            prevrtpt = Me.Route(seg - 1)
            rtept.TrackDistance = rtept(prevrtpt.Position)
        Next

    End Sub

    Public Sub ValidateRouteSegments()

        ' Any exception ends the pass at that waypoint and is only traced, so _MinSafeAltitude and
        ' _TargetCruiseAltitude keep their earlier values.
        Try
            Dim rtepTAlt As Integer = 0
            Dim MinSafeAlt As Integer = 0
            ' ETE is cleared to its default before the waypoint pass.
            PlanETE = Nothing
            For seg = 1 To Me.Route.Count - 1
                Dim rtewpt As FPWpt = Me.Route(seg)

                ' Waypoints without an identifier add nothing to the speeds or altitude maxima.
                If String.IsNullOrEmpty(rtewpt.Identifier) Then
                    Continue For
                End If

                ' Arc segments are skipped for speed, validation and both altitude maxima.
                If rtewpt.Type <> FPWaypointType.ArcSegment Then

                    ' Only waypoints that have no target speed yet are filled; speeds already set
                    ' are kept.
                    If rtewpt.TargetSpeed = 0 Then
                        Select Case rtewpt.SpeedConstraint
                            Case WptSpeedConstraint.None
                                ' When speed limits are ignored, every unconstrained waypoint gets
                                ' the plan ground speed and is marked as calculated.
                                If gATCIgnoresSpeedLimits Then
                                    rtewpt.TargetSpeed = CInt(Me.PlanGrndSpeed)
                                    'always use cruise GSpeed for VFR and full IFR Enroute when the ATC ignores speed limits is chosen
                                    rtewpt.TargetSpeedCalculated = True
                                Else
                                    ' For any waypoint before the last one at or above 10000, the
                                    ' speed is computed from this leg and the next waypoint.
                                    If seg < (Me.Route.Count - 1) Then
                                        If rtewpt.TargetAltitude >= 10000 Then
                                            rtewpt.TargetSpeed = CalcSegmentTargetSpeed(rtewpt, Me.Route(seg + 1))

                                        Else
                                            rtewpt.TargetSpeed = Min(rtewpt.TargetSpeed, 250)
                                            If gCallSign IsNot Nothing Then
                                                If gCallSign.IsHeavy Then rtewpt.TargetSpeed = Max(rtewpt.TargetSpeed, 280)
                                            End If
                                        End If
                                    Else
                                        rtewpt.TargetSpeed = Min(rtewpt.TargetSpeed, 250)
                                        If gCallSign IsNot Nothing Then
                                            If gCallSign.IsHeavy Then rtewpt.TargetSpeed = Max(rtewpt.TargetSpeed, 280)
                                        End If
                                    End If
                                End If
                            ' A waypoint with any speed constraint takes its first speed value and
                            ' is marked as not calculated.
                            Case Else
                                'Any wpt with a defined speed in a procedure gets it
                                rtewpt.TargetSpeed = rtewpt.FirstSpeed.Value
                                rtewpt.TargetSpeedCalculated = False
                        End Select
                    End If

                    ' Validated against the cruise altitude before TargetAltitude and
                    ' MinSafeAltitude are read, so the maxima use the validated values.
                    rtewpt.Validate(Me.CruiseAltitude)

                    If rtewpt.TargetAltitude > rtepTAlt Then rtepTAlt = rtewpt.TargetAltitude

                    'Find the Min Safe Altitude for the route segments
                    If rtewpt.MinSafeAltitude > MinSafeAlt Then MinSafeAlt = rtewpt.MinSafeAltitude
                End If
            Next

            ' For example, waypoints with minimum safe altitudes of 3000 and 4500 give 4500.
            Me._MinSafeAltitude = MinSafeAlt
            ' The highest waypoint target altitude becomes the target cruise altitude only when no
            ' cruise altitude is set.
            If Me.CruiseAltitude = 0 Then
                Me._TargetCruiseAltitude = rtepTAlt
            End If

            If Me.CruiseAltitude < Me._MinSafeAltitude Then
                ' RouteBearing returns 0 when an airport is missing, and also for a course that
                ' rounds to 0. Both cases skip the bearing-based altitude.
                If Me.RouteBearing <> 0 Then
                    Me._TargetCruiseAltitude = CalculateBearingBasedAltitude(Me._MinSafeAltitude, Me.RouteBearing, Me.Type = FlightPlanType.VFR, True)
                End If
            End If

        Catch e As Exception
            Trace.WriteLine("In flightplan.ValidateRouteSegments")
            Trace.WriteLine(e.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' True course from departure to destination, rounded by CInt (half values go to the even
    ''' integer).
    ''' </summary>
    Public ReadOnly Property RouteBearing() As Integer
        Get
            If Me.DepartureAirport Is Nothing OrElse Me.DestinationAirport Is Nothing Then Return 0
            Return CInt(Geo.GetTrueCourseDegrees(Me.DepartureAirport.Position, Me.DestinationAirport.Position))
        End Get
    End Property

    Public Sub Save(ByVal FilePath As String)

        ' An unnamed or default-named plan is named after FilePath with the literal text
        ' "DEFAULT_FLIGHT_PLAN_FOLDER" removed; the rest of the path stays.
        If String.IsNullOrEmpty(Me.Name) OrElse Me.Name = "New Flight Plan" Then
            Me.Name = FilePath.Replace("DEFAULT_FLIGHT_PLAN_FOLDER", "")
        End If

        ' All persisted state goes through this serializable object, and procedures are stored in
        ' their own serialized form.
        Dim sFP As New SerializableFltPlan

        If Me.ActiveSIDPlan IsNot Nothing Then
            sFP.SerializedSIDPlan = Me.ActiveSIDPlan.Serialized()
        End If

        If Me.ActiveSTARPlan IsNot Nothing Then
            sFP.SerializedSTARPlan = Me.ActiveSTARPlan.Serialized()
        End If

        If Me.ActiveApproachPlan IsNot Nothing Then
            sFP.SerializedAPPRPlan = Me.ActiveApproachPlan.Serialized()
        End If

        If Me.DepartureAirport IsNot Nothing Then
            sFP.DepartureAirportICAOCode = Me.DepartureAirport.ICAO_Code
        End If

        If Me.DestinationAirport IsNot Nothing Then
            sFP.DestinationAirportICAOCode = Me.DestinationAirport.ICAO_Code
        End If
        sFP.CruiseAltitude = Me.CruiseAltitude
        sFP.DescentRate = Me.DescentRate
        sFP.TODDistance = Me.TODDistance
        ' ETE is stored as total seconds; for example, 1 h 30 min becomes 5400.
        sFP.PlanETESeconds = Me.PlanETE.TotalSeconds
        sFP.AircraftCallSign = Me.AircraftCallSign
        sFP.PlanGrndSpeed = Me.PlanGrndSpeed
        sFP.PlanDistance = Me.PlanDistance
        sFP.Name = Me.Name
        sFP.Description = Me.Description
        sFP.Type = Me.Type

        Dim SIDend As Integer = 0
        If Me.ActiveSIDPlan IsNot Nothing Then
            SIDend = Me.ActiveSIDPlan.ActiveWaypoints.Count
        End If

        Dim STARStart As Integer
        If Me.ActiveSTARPlan IsNot Nothing Then
            STARStart = Me.Route.IndexOf(Me.ActiveSTARPlan.ActiveWaypoints(0)) - 1
        ElseIf Me.ActiveApproachPlan IsNot Nothing Then
            Dim I = (From x In Me.Route Where x.Identifier = Me.ActiveApproachPlan.Runway.ThresholdPoint.Name Select x).FirstOrDefault
            STARStart = Me.Route.IndexOf(I) 'this waypoint is the last one in the STAR but the first in the approach plan
        Else
            STARStart = Me.Route.Count - 2
        End If

        sFP.ActiveRouteWpts = Me.ActiveRouteWpts

        Try

            ' Serializing into memory first means a serializer exception is thrown before the
            ' existing file is deleted.
            Dim buffer As New MemoryStream()
            Dim sw As New StreamWriter(buffer)
            Dim serializer As New XmlSerializer(GetType(SerializableFltPlan))
            serializer.Serialize(sw, sFP)
            sw.Flush()

            ' The old file is removed just before writing because FileMode.CreateNew below throws
            ' when the file exists.
            If File.Exists(FilePath) Then
                File.Delete(FilePath)
            End If

            ' CreateNew throws if the file exists again by now; that error is caught and traced
            ' like the others.
            Dim FPstream As New FileStream(FilePath, FileMode.CreateNew, FileAccess.ReadWrite)
            buffer.WriteTo(FPstream)
            ' The file stream is closed first, then the writer, which also closes the memory
            ' buffer.
            FPstream.Close()
            sw.Close()
            sw.Dispose()

        Catch e As Exception
            Trace.WriteLine("In flightplan.Save")
            Trace.WriteLine(e.ToString)

        End Try


    End Sub

    ''' <summary>
    ''' Fills the serializable object the same way as Save, but returns the XML as a string instead
    ''' of writing a file.
    ''' </summary>
    Public Function ToXMLString() As String

        Try

            Dim sFP As New SerializableFltPlan

            If Me.ActiveSIDPlan IsNot Nothing Then
                sFP.SerializedSIDPlan = Me.ActiveSIDPlan.Serialized()
            End If

            If Me.ActiveSTARPlan IsNot Nothing Then
                sFP.SerializedSTARPlan = Me.ActiveSTARPlan.Serialized()
            End If

            If Me.ActiveApproachPlan IsNot Nothing Then
                sFP.SerializedAPPRPlan = Me.ActiveApproachPlan.Serialized()
            End If

            If Me.DepartureAirport IsNot Nothing Then
                sFP.DepartureAirportICAOCode = Me.DepartureAirport.ICAO_Code
            End If

            If Me.DestinationAirport IsNot Nothing Then
                sFP.DestinationAirportICAOCode = Me.DestinationAirport.ICAO_Code
            End If
            sFP.CruiseAltitude = Me.CruiseAltitude
            sFP.DescentRate = Me.DescentRate
            sFP.TODDistance = Me.TODDistance
            sFP.PlanETESeconds = Me.PlanETE.TotalSeconds
            sFP.AircraftCallSign = Me.AircraftCallSign
            sFP.PlanGrndSpeed = Me.PlanGrndSpeed
            sFP.PlanDistance = Me.PlanDistance
            sFP.Name = Me.Name
            sFP.Description = Me.Description
            sFP.Type = Me.Type

            Dim SIDend As Integer = 0
            If Me.ActiveSIDPlan IsNot Nothing Then
                SIDend = Me.ActiveSIDPlan.ActiveWaypoints.Count
            End If

            Dim STARStart As Integer
            If Me.ActiveSTARPlan IsNot Nothing Then
                STARStart = Me.Route.IndexOf(Me.ActiveSTARPlan.ActiveWaypoints(0)) - 1
            ElseIf Me.ActiveApproachPlan IsNot Nothing Then
                STARStart = Me.Route.IndexOf(Me.ActiveApproachPlan.ActiveWaypoints(0))
            Else
                STARStart = Me.Route.Count - 2
            End If

            sFP.ActiveRouteWpts = Me.ActiveRouteWpts

            Dim mstream = New MemoryStream()
            Dim serial = New XmlSerializer(GetType(SerializableFltPlan))
            ' An encoding without a byte-order mark keeps the returned string from starting with a
            ' BOM character.
            Dim xmlWriter = New XmlTextWriter(mstream, New UTF8Encoding(False))
            serial.Serialize(xmlWriter, sFP)
            xmlWriter.Flush()
            ' The whole buffer is decoded after the flush, so the XML text is complete.
            Return New UTF8Encoding().GetString(mstream.ToArray())

        Catch e As Exception
            Trace.WriteLine("In flightplan.ToXMLString")
            Trace.WriteLine(e.ToString)
            ' Any failure gives an empty string instead of an exception.
            Return ""

        End Try

    End Function

    ''' <summary>
    ''' Builds a new FltPlan from this plan's identity, airports, speeds and route, then recomputes
    ''' the vector start and, for IFR only, the TOD descent.
    ''' </summary>
    Public Function GetCloneRoute() As FltPlan

        Dim ClonedRoute As New FltPlan
        ' The flag is raised while the fields are copied and cleared just before return.
        ClonedRoute.CloningFlightPlan = True
        ClonedRoute.Name = Me.Name
        ClonedRoute.Description = Me.Description
        ClonedRoute.Type = Me.Type

        ClonedRoute.DestinationAirport = Me.DestinationAirport
        ClonedRoute.DestinationAirportICAOCode = Me.DestinationAirportICAOCode
        ClonedRoute.DepartureAirport = Me.DepartureAirport
        ClonedRoute.DepartureAirportICAOCode = Me.DepartureAirportICAOCode
        ClonedRoute.AircraftCallSign = Me.AircraftCallSign

        ClonedRoute._CruiseGSpeed = Me.PlanGrndSpeed
        ClonedRoute._PlanDistance = Me.PlanDistance
        ' Seconds are turned back into a TimeSpan; for example, 5400 gives 1:30:00.
        ClonedRoute._PlanETE = New TimeSpan(0, 0, Me.PlanETESeconds)

        For Each rtept As FPWpt In Me.Route
            ' Waypoints are added in route order, so leg order and indexes match this plan.
            ClonedRoute.Route.Add(rtept)
        Next
        ' The cruise altitude is copied into the target cruise field directly rather than through
        ' a property.
        ClonedRoute._TargetCruiseAltitude = Me.CruiseAltitude
        ClonedRoute._DescentRate = Me.DescentRate

        ' Runs after the route is filled because both calls use the copied waypoints.
        ClonedRoute.RefreshVectorStartPoint()
        If ClonedRoute.Type = FlightPlanType.IFR Then 'no TOD or descent calculation for departure VFR from an arbitrary location
            ' The descent result is not kept; only the clone's own state updated by the call
            ' matters.
            Dim result2 = ClonedRoute.CalculateTODDescent(0)
        End If
        ClonedRoute.CloningFlightPlan = False
        Return ClonedRoute
    End Function
End Class
