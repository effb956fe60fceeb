' Holds a flight plan's climb and descent rates, its VFR/IFR type and its filing status. A change
' to either rate rebuilds the route through BuildFPRoute(True). A change of type re-plans
' operations at the airports and then raises FltPlnTypeChanged. FileFltPlan clears the route's
' passed flags and moves the plan to Filed unless it is already Activated or Delivered.
Option Explicit On
Imports P2A2021.modP2ADataGlobal
Imports System.Xml.Serialization
Imports P2A2021.modSimGlobal

Partial Public Class FltPlan

    Private [cType] As FlightPlanType
    Private cStatus As FlightPlanStatus

    Public Property DescentRate As Integer
        Get
            Return cDescentRate
        End Get
        Set
            ' Assigning the current value does nothing, so the route is rebuilt only on a real
            ' change.
            If value <> cDescentRate Then
                cDescentRate = value
                BuildFPRoute(True)
            End If
        End Set
    End Property
    ' The unit written after a formatted climb rate (feet per minute).
    Private Const satPerUnit As String = " fpm"

    Public ReadOnly Property FormatedClimbRate
        Get
            Try
                ' A climb rate of zero or below shows a fixed phrase instead of a number.
                If cClimbRate > 0 Then
                    Return Format(cClimbRate, T.TPhrase(&H2F2E)) & satPerUnit
                Else
                    Return T.TPhrase(&H317E)
                End If
            Catch ex As TypeInitializationException
                ' The hidden phrase table is not in this build: no text, as Windows' formatting
                ' binding shows none when the getter throws (mono's binding rethrows instead).
                Return Nothing
            End Try
        End Get
    End Property
    Public Property ClimbRate As Integer
        Get
            Return cClimbRate
        End Get
        Set
            If value <> cClimbRate Then
                cClimbRate = value
                BuildFPRoute(True)
            End If
        End Set
    End Property

    <XmlIgnore>
    Public Property STARTransitionWaypoint As FPWpt
    <XmlIgnore>
    Public Property SIDTerminationWaypoint As FPWpt

    '******* FP status properties
    Public Property Type As FlightPlanType
        Get
            Return [cType]
        End Get
        Set
            Dim Dest As Airport, Depart As Airport, PlnPt As GeoPoint
            If value <> [cType] Then
                [cType] = value

                ' When no destination or departure airport is set, the aircraft's nearest airport
                ' stands in for it, but only if an aircraft exists.
                Dest = DestinationAirport
                If Dest Is Nothing AndAlso Not gAcft Is Nothing Then Dest = gAcft.NearestAirport
                Depart = DepartureAirport
                If Depart Is Nothing AndAlso Not gAcft Is Nothing Then Depart = gAcft.NearestAirport

                If Not Dest Is Nothing AndAlso value = FlightPlanType.IFR Then
                    Dest.SetUpIFRArrivalOperations(Me, Dest.ActiveArrivalRunway, gForceArrRwy OrElse gForcePilotRunwaySelect)
                Else
                    ' The VFR arrival reference point is the aircraft position, else the last
                    ' active route waypoint, else the departure airport; if none is found, PlnPt
                    ' stays Nothing and VFR arrival setup is skipped.
                    If Not gAcft Is Nothing Then
                        PlnPt = gAcft.Position
                    ElseIf ActiveRouteWpts.Count > 0 Then
                        PlnPt = ActiveRouteWpts.Last.Position
                    ElseIf Not Depart Is Nothing Then
                        PlnPt = Depart.Position
                    End If

                    If Not Depart Is Nothing Then Depart.SetUpVFRDepartureOperations("", False)
                    If Not Dest Is Nothing AndAlso Not PlnPt Is Nothing Then Dest.SetUpVFRArrivalOperations(PlnPt, "")
                End If

                RaiseEvent FltPlnTypeChanged(Me)

            End If

        End Set
    End Property
    Public Property Status As FlightPlanStatus
        Get
            Return cStatus
        End Get
        Set
            cStatus = value
        End Set
    End Property

#Region "Flight plan preparation"

    Public Sub FileFltPlan()

        For Each Wpt In Route
            Wpt.Passed = False
        Next
        ' Route is assumed to have at least one entry, with the departure airport first.
        Route(0).Passed = True                                   'mark departure airport as passed

        ' Plans already Activated or Delivered keep their status and their vector and approach
        ' start waypoints.
        If Not {FlightPlanStatus.Activated, FlightPlanStatus.Delivered}.Contains(Status) Then
            Status = FlightPlanStatus.Filed

            VectorStartWpt = Nothing
            ApprStartWpt = Nothing
        End If
    End Sub


#End Region

End Class
