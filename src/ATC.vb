' Keeps the aircraft's current air traffic control assignment: assigned and requested runways, the
' assigned and tuned controllers, the approach, STAR and SID procedures, and altitudes and
' headings. It raises an event when the runway, the controller or a procedure changes. Controller
' selection runs from the AssignXController helpers, which load an airport's controllers on
' demand, into AssignController. AssignController asks GetController for a match and stores it
' only when the type or airport differs from the current assignment. GetController falls back
' through lists of related controller types and uses frequencies from gRadioStack and the center
' at the aircraft position to choose among several candidates. Altitude setters round to hundreds,
' SetNewAssignedAltitude derives the next altitude from the shared globals gATCFlt, gATCFlightPlan
' and gAcft, and each instance copies a new approach or STAR from the global flight plan change
' event.
Option Explicit On

Imports System.Xml.Serialization

Public Class ATC

    ''' <summary>
    ''' Raised on every set of AssignedRunway, with this instance as sender, including a set to
    ''' Nothing or to the same runway.
    ''' </summary>
    Public Event AssignedRunwayChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Raised on every set of RequestedRunway, whether or not the value actually changed.
    ''' </summary>
    Public Event RequestedRunwayChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Raised on every set of AssignedATCController with the new controller, which is Nothing when
    ''' the assignment is cleared.
    ''' </summary>
    Public Event AssignedControllerChanged(ByVal NewCtlr As ATCController)

    ''' <summary>
    ''' Receives the approach's FullName, or "None" when the approach is cleared, and is raised only
    ''' when the stored reference actually changes.
    ''' </summary>
    Public Event AssignedAPPRChanged(ByVal NewAPPRName As String)

    ''' <summary>
    ''' Carries the STAR's Name rather than its FullName, or "None" when cleared.
    ''' </summary>
    Public Event AssignedSTARChanged(ByVal NewSTARName As String)

    ''' <summary>
    ''' Carries the SID's Name, or "None" when cleared.
    ''' </summary>
    Public Event AssignedSIDChanged(ByVal NewSIDName As String)

    Public Sub New()

        ' Every new instance subscribes to the module-wide flight plan event, so the approach and
        ' STAR assigned here follow whichever flight plan becomes active.
        AddHandler modP2AEventGlobal.gATCFlightPlanChanged, AddressOf gATCFlightPlanChanged

    End Sub

    ''' <summary>
    ''' Copies only plans that are not Nothing, so a flight plan without an active approach or STAR
    ''' leaves the current assignment in place; the SID is not taken from the plan here.
    ''' </summary>
    Private Sub gATCFlightPlanChanged(ByVal NewFltPln As FltPlan)
        If Not NewFltPln.ActiveApproachPlan Is Nothing Then
            AssignedApproach = NewFltPln.ActiveApproachPlan
        End If
        If Not NewFltPln.ActiveSTARPlan Is Nothing Then
            AssignedSTAR = NewFltPln.ActiveSTARPlan
        End If
    End Sub

    ''' <summary>
    ''' Resets the assignment state. The procedure setters raise their change event with "None" only
    ''' if something was assigned, while the runway and controller setters raise theirs
    ''' unconditionally. The requested and departure runways, the tuned controller, the enroute
    ''' descent altitude and the new heading are not reset.
    ''' </summary>
    Public Sub Clear()
        AssignedApproach = Nothing
        AssignedSTAR = Nothing
        AssignedSID = Nothing
        ' Writes the backing field directly because the AssignedAltitude setter ignores values of
        ' zero or less and could not clear it.
        m_AssignedAltitude = 0
        NewAssignedAltitude = 0
        AssignedATCController = Nothing
        AssignedRunway = Nothing
        ArrivalRunway = Nothing
        AssignedHeading = 0
    End Sub

    Public Property IFRArrivalSetupComplete As Boolean

    Public Property ApprovedDepartureDirection As String

    Public Property ApprovedTurnoutDirection As String

    ''' <summary>
    ''' XmlIgnore keeps this runway reference out of XML serialization, as with ArrivalRunway,
    ''' AssignedRunway and RequestedRunway.
    ''' </summary>
    <XmlIgnore>
    Public Property DepartureRunway As Runway

    <XmlIgnore>
    Public Property ArrivalRunway As Runway

    Public ReadOnly Property AssignedAptRunwayName As String
        Get
            If Not AssignedRunway Is Nothing Then
                ' Builds text such as "ABCD runway 27" from the airport's ICAO code and the runway
                ' name; it is empty when no runway is assigned.
                AssignedAptRunwayName = AssignedRunway.Airport.ICAO_Code & " runway " & AssignedRunway.Name
            Else : AssignedAptRunwayName = ""
            End If
        End Get
    End Property

    <XmlIgnore>
    Public Property AssignedRunway As Runway
        Get
            AssignedRunway = m_AssignedRunway
        End Get
        Set(value As Runway)
            ' The event is raised before logging and on every set, even when the value is
            ' unchanged; only a non-Nothing runway is traced.
            m_AssignedRunway = value
            RaiseEvent AssignedRunwayChanged(Me, New EventArgs)
            If Not value Is Nothing Then
                Trace.WriteLine("Assigning runway " & value.Name & " to 'ATC'")
            End If
        End Set
    End Property
    Private m_AssignedRunway As Runway

    Public ReadOnly Property SpokenAssignedRunway As String
        Get
            ' Returns an empty string rather than Nothing when no runway is assigned, so callers
            ' can concatenate it directly.
            If AssignedRunway IsNot Nothing Then SpokenAssignedRunway = AssignedRunway.SpokenName Else SpokenAssignedRunway = ""
        End Get
    End Property

    <XmlIgnore>
    Public Property RequestedRunway As Runway
        Get
            RequestedRunway = m_RequestedRunway
        End Get
        Set(value As Runway)
            ' The requested runway is tracked separately from the assigned one; setting it writes
            ' no trace.
            m_RequestedRunway = value
            RaiseEvent RequestedRunwayChanged(Me, New EventArgs)
        End Set
    End Property
    Private m_RequestedRunway As Runway

    Public ReadOnly Property SpokenRequestedRunway As String
        Get
            If RequestedRunway IsNot Nothing Then SpokenRequestedRunway = RequestedRunway.SpokenName Else SpokenRequestedRunway = ""
        End Get
    End Property

    Public Property CrossRunwayName As String

    ''' <summary>
    ''' GetController, AssignController and GetATCCenter all compare against this value, and each
    ''' set raises AssignedControllerChanged even when the same controller is stored again.
    ''' </summary>
    Public Property AssignedATCController As ATCController
        Get
            AssignedATCController = m_AssignedATCController
        End Get
        Set(value As ATCController)
            m_AssignedATCController = value
            RaiseEvent AssignedControllerChanged(value)
        End Set
    End Property
    Private m_AssignedATCController As ATCController

    ''' <summary>
    ''' This is the controller currently tuned, separate from the assigned one; IsDeparture,
    ''' IsApproach and the ControllerIs checks below read this one, not AssignedATCController.
    ''' </summary>
    Public Property TunedController As ATCController

    Public Function IsDeparture() As Boolean
        ' Each of these checks returns False when nothing is tuned instead of failing on Nothing.
        If TunedController IsNot Nothing Then IsDeparture = TunedController.IsDeparture() Else IsDeparture = False
    End Function

    Public Function IsApproach() As Boolean
        If TunedController IsNot Nothing Then
            Return TunedController.IsApproach()
        Else
            Return False
        End If
    End Function

    Public Function ControllerIsTower() As Boolean
        If TunedController IsNot Nothing Then
            Return TunedController.IsTower()
        Else
            Return False
        End If
    End Function

    Public Function ControllerIsClrDel() As Boolean
        Return TunedController IsNot Nothing AndAlso TunedController.IsClrDel()
    End Function

    Public Function ControllerIsGround() As Boolean
        Return TunedController IsNot Nothing AndAlso TunedController.IsGround()
    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : AssignControllerFor
    ' Date      : 9/7/2018
    ' Purpose   : Assign controller for an operation related to an airport
    '---------------------------------------------------------------------------------------
    '
    Public Function AssignControllerFor(ByVal Apt As Airport, ByVal Purpose As String, Optional ByVal ATC As ATCController = Nothing) As Boolean
        ' Rejects a missing airport or an empty purpose before the purpose text is matched.
        If Apt Is Nothing OrElse String.IsNullOrEmpty(Purpose) Then
            Return False
        End If

        ' Purpose is matched exactly and case-sensitively against "delivery", "ground" and
        ' "tower"; any other text returns False without touching the assignment.
        Select Case Purpose
            Case "delivery"
                'When contacting ATC for clearance delivery request, the default ATC will be the clearance delivery.
                'If not present on the airport, we will try the next-best match, ground, and TWR if needed.
                If Apt.ClearanceDeliveryControllers.Count > 0 Then
                    ' Each branch returns whatever the chosen Assign call returns. That is also
                    ' False when the same type at the same airport is already assigned, so False
                    ' can mean that nothing changed.
                    Return AssignClearanceDeliveryController(Apt)
                ElseIf Apt.GroundControllers.Count > 0 Then
                    Return AssignGroundController(Apt)
                ElseIf Apt.TowerControllers.Count > 0 Then
                    Return AssignTowerController(Apt)
                Else
                    Return False
                End If

            Case "ground"
                'When contacting ATC for ground request or pushback request, the default ATC will be ground controller.
                'If not present on the airport, we will try the next-best match, i.e. TWR
                If Apt.GroundControllers.Count > 0 Then
                    Return AssignGroundController(Apt)
                ElseIf Apt.TowerControllers.Count > 0 Then
                    Return AssignTowerController(Apt)
                Else
                    Return False
                End If

            Case "tower"
                'When contacting ATC for request take-off or position & hold, a given or assigned TWR, APPR or CTR is kept.
                'Otherwise we will try APPR, then TWR, then CTR
                If ATC IsNot Nothing AndAlso (ATC.IsTower OrElse ATC.IsApproach OrElse ATC.IsCenter) Then
                    gATC.AssignedATCController = ATC
                    Return True
                ElseIf gATC.AssignedATCController IsNot Nothing AndAlso
                            (gATC.AssignedATCController.IsTower OrElse gATC.AssignedATCController.IsCenter OrElse gATC.AssignedATCController.IsApproach) Then
                    ' An already assigned tower, approach or center controller is kept and
                    ' reported as success without any change.
                    Return True
                Else
                    ' If the approach, radar controller or radar director list has any entries,
                    ' the request goes to approach selection ahead of the tower.
                    If Apt.ApproachControllers.Count > 0 OrElse Apt.RadarControllers.Count > 0 OrElse Apt.RadarDirectors.Count > 0 Then
                        Return AssignApproachController(Apt)
                    ElseIf Apt.TowerControllers.Count > 0 Then
                        Return AssignTowerController(Apt)
                    Else
                        ' When the airport has neither approach nor tower lists, the center at the
                        ' aircraft's position is tried; that path ignores the airport argument.
                        Return AssignCenterController(Apt)
                    End If
                End If

            Case Else
                Return False
        End Select

    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : GetMultipleControllerEquivalentTypes
    ' Date      : 10/7/2018
    ' Purpose   : Get a list of all controller types that are compatible with the given
    '             Controller types.
    '---------------------------------------------------------------------------------------
    '
    Public Function GetMultipleControllerEquivalentTypes(ByVal CtlrTypes As IEnumerable(Of ATCControllerType)) As List(Of ATCControllerType)
        Dim TypeList As New List(Of ATCControllerType)

        For Each ctrl In CtlrTypes
            ' Merges the equivalent types of each requested type. For example, Ground and Tower
            ' share Clr_Gnd_Twr and Gnd_Twr, which then appear once after Distinct. An empty input
            ' gives an empty list.
            TypeList.AddRange(GetControllerEquivalentTypes(ctrl))
        Next

        Return TypeList.Distinct.ToList
    End Function

    ''' <summary>
    ''' Shared so it can be called without an instance, as GetController does for its last approach
    ''' fallback. The requested type comes first in most lists, but the ATIS list is ASOS, ATIS,
    ''' AWOS. MULTICOM or any type not listed yields an empty list.
    ''' </summary>
    Public Shared Function GetControllerEquivalentTypes(CtlrType As ATCControllerType) As List(Of ATCControllerType)
        Dim TypeList As New List(Of ATCControllerType)

        Select Case CtlrType
            Case ATCControllerType.ClearanceDelivery
                TypeList.AddRange({ATCControllerType.ClearanceDelivery, ATCControllerType.Clr_Gnd, ATCControllerType.Clr_Gnd_Twr,
                                  ATCControllerType.Clr_PreTaxi, ATCControllerType.Clr_Twr, ATCControllerType.Remote_ClrDel})
            Case ATCControllerType.Ground
                TypeList.AddRange({ATCControllerType.Ground, ATCControllerType.Clr_Gnd, ATCControllerType.Clr_Gnd_Twr, ATCControllerType.Gnd_Twr})
            Case ATCControllerType.Tower
                TypeList.AddRange({ATCControllerType.Tower,
                                  ATCControllerType.Twr_Apr, ATCControllerType.Twr_Dep, ATCControllerType.Clr_Gnd_Twr,
                                  ATCControllerType.Twr_Uni, ATCControllerType.Twr_FSS, ATCControllerType.Clr_Twr,
                                  ATCControllerType.Gnd_Twr, ATCControllerType.Info_Twr})
            Case ATCControllerType.Information
                TypeList.AddRange({ATCControllerType.Information,
                                  ATCControllerType.Info_FIS, ATCControllerType.Info_Twr})
            Case ATCControllerType.Departure
                TypeList.AddRange({ATCControllerType.Departure, ATCControllerType.App_Dep, ATCControllerType.Twr_Dep,
                                    ATCControllerType.RadarDirector, ATCControllerType.AirportRadarControl, ATCControllerType.RadarControl})
            Case ATCControllerType.Approach
                TypeList.AddRange({ATCControllerType.Approach, ATCControllerType.AirportRadarControl, ATCControllerType.App_Dep,
                                    ATCControllerType.RadarDirector, ATCControllerType.Twr_Apr, ATCControllerType.RadarControl})
            Case ATCControllerType.Center
                TypeList.AddRange({ATCControllerType.Center})
            Case ATCControllerType.CTAF
                ' A CTAF request also accepts Information, MULTICOM and UNICOM controllers.
                TypeList.AddRange({ATCControllerType.CTAF, ATCControllerType.Information, ATCControllerType.MULTICOM, ATCControllerType.UNICOM})
            Case ATCControllerType.FSS
                TypeList.AddRange({ATCControllerType.FSS, ATCControllerType.Info_FIS})
            Case ATCControllerType.UNICOM
                TypeList.AddRange({ATCControllerType.UNICOM, ATCControllerType.MULTICOM})
            Case ATCControllerType.ATIS
                TypeList.AddRange({ATCControllerType.ASOS, ATCControllerType.ATIS, ATCControllerType.AWOS})
            Case ATCControllerType.MULTICOM
                'No need to add anything to Multicom CTLR Types
            Case Else
                'Do nothing
        End Select
        Return TypeList
    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : GetController
    ' Date      : 10/7/2018
    ' Purpose   : Get the a controller of a given type at a given airport
    '---------------------------------------------------------------------------------------
    '
    Public Function GetController(ByVal CtlrType As ATCControllerType, ByVal Apt As Airport) As ATCController

        'First check if the currently assigned controller meet the requested criteria to prevent reassigning a new controller
        'at the given airport.
        If AssignedATCController IsNot Nothing AndAlso AssignedATCController.Type = CtlrType AndAlso
            AssignedATCController.Airport IsNot Nothing AndAlso AssignedATCController.Airport.Equals(Apt) Then
            ' The assigned controller is returned unchanged when it already has the requested type
            ' at an airport that Equals the given one, so repeated calls do not switch
            ' frequencies. The lists below are read directly from Apt, so it must not be Nothing.
            Return AssignedATCController
        End If

        ' Each branch returns Nothing when the airport has no controller of that kind. Tower and
        ' Info_Twr share a branch, as do Information and Info_FIS, and Center ignores the airport.
        Select Case CtlrType
            Case ATCControllerType.ClearanceDelivery
                If Apt.ClearanceDeliveryControllers.Count > 0 Then
                    Return Apt.ClearanceDeliveryControllers.Item(0)
                Else
                    Return Nothing
                End If
            Case ATCControllerType.Ground
                If Apt.GroundControllers.Count = 1 Then
                    Return Apt.GroundControllers.Item(0)
                ElseIf Apt.GroundControllers.Count > 1 Then
                    'More than 1 ground controller present at the airport, find the correct one.
                    Dim GndCtlrToUse As ATCController = Nothing
                    'Try to find the ground controller that only services the current airport.
                    For Each GndCtlr In Apt.GroundControllers
                        ' For each candidate, gRadioStack is asked for the distinct controllers
                        ' near its position on the same frequency, with 50 as the last argument. A
                        ' list holding only this candidate's Id means no other nearby controller
                        ' shares the frequency. The loop keeps the last such candidate.
                        Dim GndControlList As List(Of ATCController) = gRadioStack.GetNearbyATCControllersWithFreq(GndCtlr.Freq, GndCtlr.Position, 50).Distinct.ToList
                        If GndControlList.Count = 1 AndAlso GndControlList.Item(0).Id = GndCtlr.Id Then GndCtlrToUse = GndCtlr
                    Next

                    'If a controller is currently assigned, prefer a ground controller on a different frequency.
                    If AssignedATCController IsNot Nothing Then
                        ' When any controller is assigned, the loop's pick is replaced by the
                        ' first ground controller whose frequency differs from the assigned one;
                        ' this can be Nothing if all of them share it.
                        GndCtlrToUse = (From c In Apt.GroundControllers Where c.Freq <> AssignedATCController.Freq Select c).FirstOrDefault
                    End If
                    ' Falls back to the first entry, so this branch returns a controller whenever
                    ' the list has two or more entries.
                    If GndCtlrToUse Is Nothing Then GndCtlrToUse = Apt.GroundControllers.Item(0)
                    Return GndCtlrToUse
                Else
                    Return Nothing
                End If
            Case ATCControllerType.Tower, ATCControllerType.Info_Twr
                If Apt.TowerControllers.Count = 1 Then
                    Return Apt.TowerControllers.Item(0)
                ElseIf Apt.TowerControllers.Count > 1 Then
                    'More than 1 tower present at the airport, find the correct one.
                    Dim TwrCtlrToUse As ATCController = Nothing
                    'Prefer a controller that is a tower only.
                    Dim QueryResult As ATCController = (From qRes In Apt.TowerControllers Where qRes.Type = ATCControllerType.Tower Select qRes).FirstOrDefault
                    If QueryResult IsNot Nothing Then
                        Return QueryResult
                    Else
                        'Try to find the tower that only services the current airport.
                        For Each TwrCtlr In Apt.TowerControllers
                            Dim TwrControlList As List(Of ATCController) = gRadioStack.GetNearbyATCControllersWithFreq(TwrCtlr.Freq, TwrCtlr.Position, 50).Distinct.ToList
                            ' Removing the candidate from its own nearby list and finding the list
                            ' empty means no other nearby controller uses its frequency. Unlike
                            ' the ground branch, this relies on list equality instead of Id.
                            Dim success As Boolean = TwrControlList.Remove(TwrCtlr)
                            If TwrControlList.Count = 0 Then TwrCtlrToUse = TwrCtlr
                        Next

                        'If a controller is currently assigned, prefer a tower on a different frequency.
                        If AssignedATCController IsNot Nothing Then
                            ' As in the ground branch, when any controller is assigned, the first
                            ' tower on a different frequency takes the place of the loop's result.
                            TwrCtlrToUse = (From c In Apt.TowerControllers Where c.Freq <> AssignedATCController.Freq Select c).FirstOrDefault
                        End If
                        If TwrCtlrToUse Is Nothing Then TwrCtlrToUse = Apt.TowerControllers.Item(0)
                        Return TwrCtlrToUse
                    End If
                Else
                    Return Nothing
                End If
            Case ATCControllerType.Departure
                If Apt.DepartureControllers.Count = 1 Then
                    Return Apt.DepartureControllers.Item(0)
                ElseIf Apt.DepartureControllers.Count > 1 Then
                    Dim DepCtlrToUse As ATCController = Nothing
                    ' The center at the aircraft's current position, used to avoid a departure
                    ' frequency that the center also uses.
                    Dim ArtcControllerWithFreq = GetARTCController(gAcft.Position)
                    ' Without a center at the aircraft position the loop is skipped, and the
                    ' fallback below takes the first departure controller.
                    If ArtcControllerWithFreq IsNot Nothing Then
                        For Each DepCtlr In Apt.DepartureControllers
                            Dim DepControlList As List(Of ATCController) = gRadioStack.GetNearbyATCControllersWithFreq(DepCtlr.Freq, DepCtlr.Position, 50).Distinct.ToList
                            Dim success As Boolean = DepControlList.Remove(DepCtlr)
                            ' A candidate qualifies only if it is alone on its frequency nearby
                            ' and that frequency differs from the center's; the last qualifying
                            ' candidate wins.
                            If DepControlList.Count = 0 Then
                                'Prevent selecting a departure controller that provides service at both the airport and ATC Center.
                                If Not ArtcControllerWithFreq.Freq = DepCtlr.Freq Then
                                    'We have found a departure controller that can be used.
                                    DepCtlrToUse = DepCtlr
                                End If
                            End If
                        Next
                    End If

                    'If a controller that solely services on Departure and that meets all other criteria can be not be found, then find one based on
                    'simple criteria.
                    If DepCtlrToUse Is Nothing Then
                        'Default to assigning the first Departure Controller
                        DepCtlrToUse = Apt.DepartureControllers.Item(0)

                        'If the first Departure Controller frequency is the same as the ATC Center controller, then assign the next non-
                        'equal frequency of the departure controller
                        If ArtcControllerWithFreq IsNot Nothing Then
                            ' Example: with departure frequencies A and B and a center on A, the
                            ' second entry (B) is chosen without itself being compared to the
                            ' center. Count is above one here, so index 1 exists.
                            If DepCtlrToUse.Freq = ArtcControllerWithFreq.Freq Then
                                DepCtlrToUse = Apt.DepartureControllers.Item(1)
                            End If
                        End If
                    End If
                    Return DepCtlrToUse

                ElseIf Apt.RadarDirectors.Count = 1 Then
                    ' With no departure controllers, a departure request falls back in order to
                    ' radar directors, radar controllers and then approach controllers.
                    Return Apt.RadarDirectors.Item(0)
                ElseIf Apt.RadarDirectors.Count > 1 Then
                    Dim RdrsCtlrToUse As ATCController = Nothing
                    For Each RdrsCtlr In Apt.RadarDirectors
                        Dim RdrsControlList As List(Of ATCController) = gRadioStack.GetNearbyATCControllersWithFreq(RdrsCtlr.Freq, RdrsCtlr.Position, 50).Distinct.ToList
                        RdrsControlList.Remove(RdrsCtlr)
                        If RdrsControlList.Count = 0 Then
                            RdrsCtlrToUse = RdrsCtlr
                        End If
                    Next
                    ' Unlike the departure branch, the center is looked up only when no unshared
                    ' candidate was found, and the center's frequency does not filter the loop.
                    If RdrsCtlrToUse Is Nothing Then
                        Dim ArtcControllerWithFreq = GetARTCController(gAcft.Position)
                        'Default to assigning the first Radar Director Controller
                        RdrsCtlrToUse = Apt.RadarDirectors.Item(0)
                        'If the first Radar Director Controller frequency is the same as the ATC Center controller, then assign the next non-equal frequency of the Radar Director controller
                        If ArtcControllerWithFreq IsNot Nothing Then
                            If RdrsCtlrToUse.Freq = ArtcControllerWithFreq.Freq Then
                                RdrsCtlrToUse = Apt.RadarDirectors(1)
                            End If
                        End If
                    End If
                    Return RdrsCtlrToUse
                ElseIf Apt.RadarControllers.Count = 1 Then
                    Return Apt.RadarControllers.Item(0)
                ElseIf Apt.RadarControllers.Count > 1 Then
                    Dim RdrCtlrToUse As ATCController = Nothing
                    For Each RdrCtlr In Apt.RadarControllers
                        Dim RdrControlList As List(Of ATCController) = gRadioStack.GetNearbyATCControllersWithFreq(RdrCtlr.Freq, RdrCtlr.Position, 50).Distinct.ToList
                        Dim success As Boolean = RdrControlList.Remove(RdrCtlr)
                        If RdrControlList.Count = 0 Then RdrCtlrToUse = RdrCtlr
                    Next
                    If RdrCtlrToUse Is Nothing Then
                        Dim ArtcControllerWithFreq = GetARTCController(gAcft.Position)
                        'Default to assigning the first Radar Controller
                        RdrCtlrToUse = Apt.RadarControllers.Item(0)
                        'If the first Radar Controller frequency is the same as the ATC Center controller, then assign the next non-equal frequency of the Radar controller
                        If ArtcControllerWithFreq IsNot Nothing Then
                            If RdrCtlrToUse.Freq = ArtcControllerWithFreq.Freq Then
                                RdrCtlrToUse = Apt.RadarControllers(1)
                            End If
                        End If
                    End If
                    Return RdrCtlrToUse
                ElseIf Apt.ApproachControllers.Count = 1 Then
                    Return Apt.ApproachControllers.Item(0)
                ElseIf Apt.ApproachControllers.Count > 1 Then
                    Dim AppCtlrToUse As ATCController = Nothing
                    For Each AppCtlr In Apt.ApproachControllers
                        Dim AppControlList As List(Of ATCController) = gRadioStack.GetNearbyATCControllersWithFreq(AppCtlr.Freq, AppCtlr.Position, 50).Distinct.ToList
                        Dim success As Boolean = AppControlList.Remove(AppCtlr)
                        If AppControlList.Count = 0 Then AppCtlrToUse = AppCtlr
                    Next
                    If AppCtlrToUse Is Nothing Then
                        Dim ArtcControllerWithFreq = GetARTCController(gAcft.Position)
                        'Default to assigning the first Approach Controller
                        AppCtlrToUse = Apt.ApproachControllers.Item(0)
                        'If the first Approach Controller frequency is the same as the ATC Center controller, then assign the next non-equal frequency of the Approach controller
                        If ArtcControllerWithFreq IsNot Nothing Then
                            If AppCtlrToUse.Freq = ArtcControllerWithFreq.Freq Then
                                AppCtlrToUse = Apt.ApproachControllers.Item(1)
                            End If
                        End If
                    End If
                    Return AppCtlrToUse
                Else
                    Return Nothing
                End If
            ' An approach request falls back in order through approach controllers, radar
            ' directors, radar controllers and finally any approach-equivalent controller at the
            ' airport.
            Case ATCControllerType.Approach
                If Apt.ApproachControllers.Count = 1 Then
                    Return Apt.ApproachControllers.Item(0)
                ElseIf Apt.ApproachControllers.Count > 1 Then
                    Dim AppCtlrToUse = Nothing
                    If AppCtlrToUse Is Nothing Then
                        For Each AppCtlr In Apt.ApproachControllers
                            Dim AppControlList As List(Of ATCController) = gRadioStack.GetNearbyATCControllersWithFreq(AppCtlr.Freq, AppCtlr.Position, 50).Distinct.ToList
                            Dim success As Boolean = AppControlList.Remove(AppCtlr)
                            If AppControlList.Count = 0 Then AppCtlrToUse = AppCtlr
                        Next
                        ' If the unshared candidate is on the assigned controller's frequency, the
                        ' first approach controller on a different frequency replaces it. If there
                        ' is no candidate, the fallback to the first entry applies. Center
                        ' frequencies are not consulted in this case.
                        If Not AssignedATCController Is Nothing AndAlso Not AppCtlrToUse Is Nothing Then
                            If AssignedATCController.Freq = AppCtlrToUse.Freq Then
                                AppCtlrToUse = (From c In Apt.ApproachControllers Where c.Freq <> AssignedATCController.Freq Select c).FirstOrDefault
                            End If
                        End If
                    End If
                    If AppCtlrToUse Is Nothing Then AppCtlrToUse = Apt.ApproachControllers.Item(0)
                    Return AppCtlrToUse
                ElseIf Apt.RadarDirectors.Count = 1 Then
                    Return Apt.RadarDirectors.Item(0)
                ElseIf Apt.RadarDirectors.Count > 1 Then
                    Dim RdrsCtlrToUse As ATCController = Nothing
                    For Each RdrsCtlr In Apt.RadarDirectors
                        Dim RdrsControlList As List(Of ATCController) = gRadioStack.GetNearbyATCControllersWithFreq(RdrsCtlr.Freq, RdrsCtlr.Position, 50).Distinct.ToList
                        Dim success As Boolean = RdrsControlList.Remove(RdrsCtlr)
                        If RdrsControlList.Count = 0 Then RdrsCtlrToUse = RdrsCtlr
                    Next
                    ' Same frequency switch as above, for radar directors; if the query yields
                    ' Nothing, the first radar director is returned.
                    If Not AssignedATCController Is Nothing AndAlso Not RdrsCtlrToUse Is Nothing Then
                        If AssignedATCController.Freq = RdrsCtlrToUse.Freq Then
                            RdrsCtlrToUse = (From c In Apt.RadarDirectors Where c.Freq <> AssignedATCController.Freq Select c).FirstOrDefault
                        End If
                    End If
                    If RdrsCtlrToUse Is Nothing Then
                        Return Apt.RadarDirectors.Item(0)
                    Else
                        Return RdrsCtlrToUse
                    End If
                ElseIf Apt.RadarControllers.Count = 1 Then
                    Return Apt.RadarControllers.Item(0)
                ElseIf Apt.RadarControllers.Count > 1 Then
                    Dim RdrCtlrToUse As ATCController = Nothing
                    For Each RdrCtlr In Apt.RadarControllers
                        Dim RdrControlList As List(Of ATCController) = gRadioStack.GetNearbyATCControllersWithFreq(RdrCtlr.Freq, RdrCtlr.Position, 50).Distinct.ToList
                        Dim success As Boolean = RdrControlList.Remove(RdrCtlr)
                        If RdrControlList.Count = 0 Then
                            RdrCtlrToUse = RdrCtlr
                        End If
                    Next
                    ' Same frequency switch again, for radar controllers, with the first entry as
                    ' the fallback.
                    If Not AssignedATCController Is Nothing AndAlso Not RdrCtlrToUse Is Nothing Then
                        If AssignedATCController.Freq = RdrCtlrToUse.Freq Then
                            RdrCtlrToUse = (From c In Apt.RadarControllers Where c.Freq <> AssignedATCController.Freq Select c).FirstOrDefault
                        End If
                    End If
                    If RdrCtlrToUse Is Nothing Then
                        Return Apt.RadarControllers.Item(0)
                    Else
                        Return RdrCtlrToUse
                    End If
                Else
                    ' When none of the specific lists have entries, any airport controller whose
                    ' type is approach-equivalent is taken, or Nothing if there is none.
                    Return (From c In Apt.ATCControllers Where GetControllerEquivalentTypes(ATCControllerType.Approach).Contains(c.Type) Select c).FirstOrDefault
                End If
            Case ATCControllerType.CTAF
                If Apt.CTAFControllers.Count > 0 Then
                    Return Apt.CTAFControllers.Item(0)
                Else
                    Return Nothing
                End If
            Case ATCControllerType.FSS
                If Apt.FSSControllers.Count > 0 Then
                    Return Apt.FSSControllers.Item(0)
                Else
                    Return Nothing
                End If
            Case ATCControllerType.Information, ATCControllerType.Info_FIS
                If Apt.InfoControllers.Count > 0 Then
                    Return Apt.InfoControllers.Item(0)
                Else
                    Return Nothing
                End If
            Case ATCControllerType.UNICOM
                If Apt.UnicomControllers.Count > 0 Then
                    Return Apt.UnicomControllers.Item(0)
                Else
                    Return Nothing
                End If
            Case ATCControllerType.MULTICOM
                If Apt.MulticomControllers.Count > 0 Then
                    Return Apt.MulticomControllers.Item(0)
                Else
                    Return Nothing
                End If
            Case ATCControllerType.ATIS
                If Apt.ATISControllers.Count > 0 Then
                    Return Apt.ATISControllers.Item(0)
                Else
                    Return Nothing
                End If
            Case ATCControllerType.Center
                ' Center selection ignores the airport and depends on the aircraft position and
                ' the current assignment, so it can return Nothing (see GetATCCenter).
                Return GetATCCenter()
            Case Else
                Return Nothing
        End Select

    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : AssignController
    ' Date      : 10/7/2018
    ' Purpose   : Assign a controller of a given type at a given airport
    '---------------------------------------------------------------------------------------
    '
    Public Function AssignController(ByVal CtlrType As ATCControllerType, ByVal Apt As Airport) As Boolean
        ' Returns True only when a new controller was stored. If the assigned controller has the
        ' same type and its airport is Nothing or has the same ICAO code, nothing is stored and
        ' False is returned, even if GetController would pick a different controller.
        If Not AssignedATCController Is Nothing Then
            ' Apt.ICAO_Code is read here whenever the assigned controller has an airport, so Apt
            ' must not be Nothing.
            If AssignedATCController.Type <> CtlrType OrElse Not (AssignedATCController.Airport Is Nothing OrElse AssignedATCController.Airport.ICAO_Code = Apt.ICAO_Code) Then
                Dim Ctlr As ATCController = GetController(CtlrType, Apt)
                If Not Ctlr Is Nothing Then
                    AssignedATCController = Ctlr
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            ' With nothing assigned, whatever controller GetController finds is stored.
            Dim Ctlr As ATCController = GetController(CtlrType, Apt)
            If Not Ctlr Is Nothing Then
                AssignedATCController = Ctlr
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public ReadOnly Property SpokenAssignedATCController As String
        Get
            If Not AssignedATCController Is Nothing Then
                Return AssignedATCController.SpokenName
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Ignores its airport argument and stores the center from GetATCCenter only when its frequency
    ''' differs from the assigned one, so an already assigned center gives False. Unlike
    ''' SetATCCenter, it does not record the aircraft position.
    ''' </summary>
    Public Function AssignCenterController(ByVal Apt As Airport) As Boolean
        Dim Ctlr = GetATCCenter()
        If Not Ctlr Is Nothing Then
            If AssignedATCController Is Nothing OrElse AssignedATCController.Freq <> Ctlr.Freq Then
                AssignedATCController = Ctlr
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    Public Function AssignClearanceDeliveryController(ByVal Apt As Airport) As Boolean
        If Apt Is Nothing Then Return False
        ' Loads the airport's controller lists through Init(True) on first use, when they are
        ' empty, before AssignController reads them; the other Assign helpers below follow the
        ' same order.
        If Apt.Controllers.Count = 0 Then Apt.Init(True)
        Return AssignController(ATCControllerType.ClearanceDelivery, Apt)
    End Function

    Public Function AssignGroundController(ByVal Apt As Airport) As Boolean
        If Apt Is Nothing Then Return False
        If Apt.Controllers.Count = 0 Then Apt.Init(True)
        Return AssignController(ATCControllerType.Ground, Apt)
    End Function

    Public Function AssignCTAFController(ByVal Apt As Airport) As Boolean
        If Apt Is Nothing Then Return False
        If Apt.Controllers.Count = 0 Then Apt.Init(True)
        ' Tries CTAF, then UNICOM, then Info_FIS (served from the airport's info controllers),
        ' then MULTICOM, and stops at the first call that returns True.
        If AssignController(ATCControllerType.CTAF, Apt) Then Return True
        If AssignController(ATCControllerType.UNICOM, Apt) Then Return True
        If AssignController(ATCControllerType.Info_FIS, Apt) Then Return True
        Return AssignController(ATCControllerType.MULTICOM, Apt)
    End Function

    Public Function AssignTowerController(ByVal Apt As Airport) As Boolean
        If Apt Is Nothing Then Return False
        If Apt.Controllers.Count = 0 Then Apt.Init(True)
        Return AssignController(ATCControllerType.Tower, Apt)
    End Function

    Public Function AssignInfoController(ByVal Apt As Airport) As Boolean
        If Apt Is Nothing Then Return False
        If Apt.Controllers.Count = 0 Then Apt.Init(True)
        Return AssignController(ATCControllerType.Information, Apt)
    End Function

    Public Function AssignFSSController(Apt As Airport) As Boolean
        If Apt Is Nothing Then Return False
        If Apt.Controllers.Count = 0 Then Apt.Init(True)
        Return AssignController(ATCControllerType.FSS, Apt)
    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : AssignApproachController
    ' Date      : 11/7/2018
    ' Purpose   : Assign an approach controller to the aircraft
    '---------------------------------------------------------------------------------------
    '
    Public Function AssignApproachController(ByVal Apt As Airport) As Boolean

        If Apt Is Nothing Then Return False
        If Apt.Controllers.Count = 0 Then Apt.Init(True)

        Return AssignController(ATCControllerType.Approach, Apt)

    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : AssignDepartureController
    ' Date      : 11/7/2018
    ' Purpose   : Assign a departure controller to the aircraft
    '---------------------------------------------------------------------------------------
    '
    Public Function AssignDepartureController(ByVal Apt As Airport) As Boolean

        If Apt Is Nothing Then Return False
        If Apt.Controllers.Count = 0 Then Apt.Init(True)

        Return AssignController(ATCControllerType.Departure, Apt)
    End Function

    Public ReadOnly Property AssignedFreq As Single
        Get
            If AssignedATCController IsNot Nothing Then
                ' Zero when no controller is assigned.
                Return AssignedATCController.Freq
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property SpokenAssignedFrequency As String
        Get
            If AssignedATCController IsNot Nothing Then
                ' Uses the controller's Frequency.Value, while SpokenAssignedFreq below uses Freq;
                ' both return an empty string when nothing is assigned.
                Return modP2AGlobals.GenerateFrequecyPhonetic(AssignedATCController.Frequency.Value)
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property SpokenAssignedFreq As String
        Get
            If AssignedATCController IsNot Nothing Then
                Return modP2AGlobals.GenerateFrequecyPhonetic(AssignedATCController.Freq)
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Set only by SetATCCenter, to the aircraft position at the moment a center controller was
    ''' stored.
    ''' </summary>
    Public Property PositionWhenAssignedLastATCCenter As GeoPoint

    ''' <summary>
    ''' Starts as a new GeoPoint rather than Nothing, so reading it before any contact does not
    ''' yield Nothing.
    ''' </summary>
    Public Property LastContactPosition As New GeoPoint

    Private m_HandoffFrequencies As New List(Of Single)

    ''' <summary>
    ''' Returns True only when a center was found and stored, and records the aircraft position
    ''' along with it.
    ''' </summary>
    Public Function SetATCCenter() As Boolean
        Dim CenterCtlr As ATCController = GetATCCenter()

        If Not CenterCtlr Is Nothing Then
            ' A center on the same frequency as the assigned controller is not stored again, so
            ' repeated calls within one center's area return False.
            If AssignedATCController Is Nothing OrElse AssignedATCController.Freq <> CenterCtlr.Freq Then
                AssignedATCController = CenterCtlr
                PositionWhenAssignedLastATCCenter = gAcft.Position
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the center at the aircraft position when nothing is assigned, when the assigned
    ''' frequency differs, or when the assigned controller is itself a center on that frequency. If
    ''' a controller of another type shares the center's frequency, no branch matches and the
    ''' function returns its default, Nothing.
    ''' </summary>
    Public Function GetATCCenter() As ATCController

        Dim center As ATCController = GetARTCController(gAcft.Position)

        If Not center Is Nothing Then
            If AssignedATCController Is Nothing Then
                Return center
            ElseIf AssignedATCController.Freq <> center.Freq Then
                Return center
            ElseIf AssignedATCController.Type = ATCControllerType.Center AndAlso AssignedATCController.Freq = center.Freq Then
                Return center
            End If
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Produces a random frequency that is not in FlightData.ATISFrequencies by looping until a
    ''' non-zero value outside that list comes out; Randomize reseeds on each pass.
    ''' </summary>
    Private Function GenerateInitHandoffFreq() As Single
        Dim freq As Single = 0.0F
        While freq = 0.0F
            Randomize()
            ' Int(5 * Rnd() + 124) gives a whole number from 124 to 128.
            Dim decMhz As Integer = CInt(Int((5 * Rnd()) + 124))
            ' The suffix is Rnd() * 10 rounded and then divided by 10, so it is a tenth from 0.0
            ' to 1.0; for example, Rnd 0.34 gives 0.3.
            Dim decSufx As Double = (Math.Round(Rnd() * 10, 0) / 10)
            freq = CSng(decMhz + decSufx)
            ' Example: whole part 126 with suffix 0.3 gives 126.3; i = 2 adds 0.025 for 126.325, i
            ' = 3 adds 0.05 for 126.35, and i = 1 leaves the value unchanged.
            Dim i As Integer = CInt(Int((3 * Rnd()) + 1))
            Select Case i
                Case 2
                    freq = CSng(Math.Round(freq + 0.025, 3))
                Case 3
                    freq = CSng(Math.Round(freq + 0.05, 2))
                Case 4
                    freq = CSng(Math.Round(freq + 0.075, 3))
            End Select
            'Need to make sure that the new frequency is not the same as the ATIS frequency
            If FlightData.ATISFrequencies.Contains(freq) Then freq = 0.0F
        End While
        Return freq
    End Function

    Public Property InitialAltitude As Integer

    Public Property EnrouteDescentAltitude As Integer
        Get
            EnrouteDescentAltitude = m_EnrouteDescentAltitude
        End Get
        Set(value As Integer)
            ' Rounds to the nearest hundred using Math.Round's default round-half-to-even rule:
            ' 12345 becomes 12300, 12350 becomes 12400 and 12250 becomes 12200.
            m_EnrouteDescentAltitude = CInt(Math.Round(value / 100, 0) * 100)
        End Set
    End Property
    Private m_EnrouteDescentAltitude As Integer

    Public Property AssignedAltitude As Integer
        Get
            AssignedAltitude = m_AssignedAltitude
        End Get
        Set(value As Integer)
            ' Values of zero or less are ignored, so this setter cannot clear the altitude; Clear
            ' writes the field instead.
            If value > 0 Then
                m_AssignedAltitude = CInt(Math.Round(value / 100, 0) * 100)
                ' A real assignment clears the enroute descent altitude, so the spoken altitude
                ' follows the assigned one.
                m_EnrouteDescentAltitude = 0
            End If
        End Set
    End Property
    Private m_AssignedAltitude As Integer

    ''' <summary>
    ''' Default indexed property that takes the transition altitude; the assigned altitude wins over
    ''' the enroute descent altitude. When both are zero neither branch runs, and the getter returns
    ''' Nothing rather than an empty string.
    ''' </summary>
    Default Public ReadOnly Property SpokenAssignedAltitude(tTransAlt As Integer) As String
        Get
            If AssignedAltitude > 0 Then
                SpokenAssignedAltitude = modGlobalSpeech.GenerateAltitudePhonetic(AssignedAltitude, tTransAlt)
            ElseIf EnrouteDescentAltitude > 0 Then
                SpokenAssignedAltitude = modGlobalSpeech.GenerateAltitudePhonetic(EnrouteDescentAltitude, tTransAlt)
            End If
        End Get
    End Property

    Public Property NewAssignedAltitude As Integer
        Get
            NewAssignedAltitude = m_NewAssignedAltitude
        End Get
        Set(value As Integer)
            ' Unlike AssignedAltitude, zero and negative values are stored here, rounded to
            ' hundreds in the same way.
            m_NewAssignedAltitude = CInt(Math.Round(value / 100, 0) * 100)
        End Set
    End Property
    Private m_NewAssignedAltitude As Integer

    ''' <summary>
    ''' Computes NewAssignedAltitude from the shared flight state and writes only that property;
    ''' updating AssignedAltitude is left to the caller.
    ''' </summary>
    Friend Sub SetNewAssignedAltitude()
        ' Arrival states (IFR or VFR vectored arrival, cleared for approach) take the first
        ' branch, and every path through it ends with Exit Sub.
        If {FlightState.IFRVectoredArrival, FlightState.ClearedForApproach, FlightState.VFRVectoredArrival}.Contains(gATCFlt.State.State) Then
            'Try to get a more sensible altitude based on the location of the waypoint and the original flight plan

            If Not AssignedApproach Is Nothing Then
                If Not gATCFlt.NextWaypoint Is Nothing Then
                    ' The next waypoint's target altitude is used unless that waypoint is the last
                    ' active waypoint of the assigned approach; the last waypoint falls through to
                    ' the pattern altitude below.
                    If Not gATCFlt.NextWaypoint Is AssignedApproach.ActiveWaypoints.Last Then
                        NewAssignedAltitude = gATCFlt.NextWaypoint.TargetAltitude
                        Exit Sub
                    End If
                End If
            End If
            If Not gATCFlightPlan Is Nothing Then
                Dim Apt As Airport = gATCFlightPlan.DestinationAirport
                If gATCFlightPlan.Type = FlightPlanType.IFR Then
                    ' Pattern altitude at the destination: for example, elevation 430 plus a
                    ' pattern height of 1500 gives 1930, which rounds to 1900. IFR plans use
                    ' gIFRPatternAGL and all others use gVFRPatternAGL.
                    NewAssignedAltitude = CInt(Math.Round(((Apt.Elevation + gIFRPatternAGL) / 100).Value, 0) * 100)
                    Exit Sub
                Else
                    NewAssignedAltitude = CInt(Math.Round(((Apt.Elevation + gVFRPatternAGL) / 100).Value, 0) * 100)
                    Exit Sub
                End If
            Else
                ' Without a flight plan, the nearest land airport to the aircraft supplies the
                ' elevation for a VFR pattern altitude.
                Dim Apt As Airport = gAcft.NearestLandAirport
                NewAssignedAltitude = CInt(Math.Round(((Apt.Elevation + gVFRPatternAGL) / 100).Value, 0) * 100)
                Exit Sub
            End If
            'Should never get here.
        Else

            If Not gATCFlt.NextWaypoint Is Nothing AndAlso Not gATCFlightPlan Is Nothing Then
                ' Outside arrival states, an altitude is chosen only while the aircraft is farther
                ' from the destination than the top-of-descent distance, or when no TOD distance
                ' is set; otherwise NewAssignedAltitude keeps its previous value.
                If gATCFlightPlan.TODDistance = 0 OrElse gAcft.GetDistanceToAirport(gATCFlightPlan.DestinationAirport) > gATCFlightPlan.TODDistance Then
                    ' The waypoint's own target altitude is used unless it is zero or the waypoint
                    ' is an airport; the plan's cruise altitude comes next.
                    If gATCFlt.NextWaypoint.TargetAltitude > 0 AndAlso Not gATCFlt.NextWaypoint.Type = FPWaypointType.Airport Then
                        NewAssignedAltitude = gATCFlt.NextWaypoint.TargetAltitude
                    ElseIf Not gATCFlightPlan Is Nothing AndAlso gATCFlightPlan.CruiseAltitude > 0 Then
                        NewAssignedAltitude = gATCFlightPlan.CruiseAltitude
                    ElseIf Not gATCFlt.NextWaypoint Is Nothing AndAlso gATCFlightPlan Is Nothing Then
                        NewAssignedAltitude = Math.Max(gATCFlt.NextWaypoint.MinSafeAltitude, gATCFlt.NextWaypoint.TargetAltitude)
                    Else
                        ' Last resort: the highest terrain between the aircraft and the next
                        ' waypoint from Geo.GetMaxElevation, plus gMinEnrouteAGL; the setter then
                        ' rounds the sum to hundreds.
                        NewAssignedAltitude = Geo.GetMaxElevation(gAcft.Position, gATCFlt.NextWaypoint.Position, 1.0F, 100, 1.0F) + gMinEnrouteAGL
                    End If
                End If
            End If

        End If
        ' Reached only from the non-arrival branch. While no altitude has been assigned yet, this
        ' replaces any value chosen above with the higher of the next waypoint's minimum safe
        ' altitude and target altitude.
        If AssignedAltitude = 0 AndAlso gATCFlt.NextWaypoint IsNot Nothing Then NewAssignedAltitude = Math.Max(gATCFlt.NextWaypoint.MinSafeAltitude, gATCFlt.NextWaypoint.TargetAltitude)
    End Sub

    Public Property CruiseAltitude As Integer

    Public Property AssignedHeading As Integer

    Public Property NewAssignedHeading As Integer

    Public ReadOnly Property SpokenAssignedHeading As String
        Get
            ' Spoken from AssignedHeading rather than NewAssignedHeading, and produced even when
            ' the heading is zero.
            Return modP2AGlobals.GenerateHeadingPhonetic(AssignedHeading)
        End Get
    End Property

    Private m_AssignedApproachType As ApproachType
    Public Property AssignedApproachType As ApproachType
        Get
            ' Comparing the enum to Nothing tests for its default value. The type is filled once
            ' from AssignedApproach and then kept, even if the approach changes later, until it is
            ' set again.
            If m_AssignedApproachType = Nothing AndAlso Not AssignedApproach Is Nothing Then
                m_AssignedApproachType = AssignedApproach.Type
            End If
            Return m_AssignedApproachType
        End Get
        Set(value As ApproachType)
            m_AssignedApproachType = value
        End Set
    End Property

    Public Property VFRDepartureType As modGlobalSpeech.VFRDepartureType

    ''' <summary>
    ''' The planned approach, STAR and arrival runway are kept apart from the assigned ones and
    ''' raise no events.
    ''' </summary>
    Public Property PlannedApproach As ApproachPlan
    Public Property PlannedSTAR As STARPlan
    Public Property PlannedArrivalRunway As Runway

    Public Property AssignedApproach As ApproachPlan
        Get
            AssignedApproach = m_AssignedApproach
        End Get
        Set(value As ApproachPlan)
            ' Because of the reference check, assigning the same plan object again raises no
            ' AssignedAPPRChanged and writes no trace.
            If Not ReferenceEquals(value, m_AssignedApproach) Then
                m_AssignedApproach = value

                Dim AppName As String = "None"
                If Not value Is Nothing Then AppName = value.FullName

                RaiseEvent AssignedAPPRChanged(AppName)
                If Not value Is Nothing Then Trace.WriteLine("Assigning Approach " & value.FullName & " to 'ATC'")
            End If
        End Set
    End Property
    Private m_AssignedApproach As ApproachPlan

    Public Property AssignedSTAR As STARPlan
        Get
            AssignedSTAR = m_AssignedSTAR
        End Get
        Set(value As STARPlan)
            ' The STAR event carries Name, while the trace line uses FullName.
            If Not ReferenceEquals(value, m_AssignedSTAR) Then
                m_AssignedSTAR = value

                Dim AppName As String = "None"
                If Not value Is Nothing Then AppName = value.Name

                RaiseEvent AssignedSTARChanged(AppName)
                If Not value Is Nothing Then Trace.WriteLine("Assigning STAR " & value.FullName & " to 'ATC'")
            End If
        End Set
    End Property
    Private m_AssignedSTAR As STARPlan

    Public Property AssignedSID As SIDPlan
        Get
            AssignedSID = m_AssignedSID
        End Get
        Set(value As SIDPlan)
            ' The flight plan handler in this class does not set the SID, so it changes only
            ' through this setter and Clear.
            If Not ReferenceEquals(value, m_AssignedSID) Then
                m_AssignedSID = value

                Dim AppName As String = "None"
                If Not value Is Nothing Then AppName = value.Name

                RaiseEvent AssignedSIDChanged(AppName)
                If Not value Is Nothing Then Trace.WriteLine("Assigning SID " & value.FullName & " to 'ATC'")
            End If
        End Set
    End Property
    Private m_AssignedSID As SIDPlan

End Class
