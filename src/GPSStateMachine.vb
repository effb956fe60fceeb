' Tracks the current and previous GPS state and, on each change, raises StateChanged and rebuilds
' ActiveTriggers from the triggers registered for the new state. Callers register state and
' trigger pairs with CheckTriggers first. CheckActiveTriggers then turns each registered trigger's
' enum name into a method name beginning with Check and invokes that method by reflection.
Imports P2A2021.P2SeatMappings
Imports System.Data.Entity
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.FileIO
Imports System.Xml.Serialization

Public Class GPSStateMachine

    Public Event StateChanged(OldState As GPSState, NewState As GPSState)

    Dim _GPSState, _PreviousState As GPSState
    ''' <summary>
    ''' Is VFR flight following activated
    ''' </summary>
    ''' <remarks></remarks>
    Public VFRFlightFollowingActivated As Boolean

    ''' <summary>
    ''' Does the pilot have a filed Flight Plan
    ''' </summary>
    ''' <remarks></remarks>
    Public FlightPlanFiled As Boolean

    ''' <summary>
    ''' If the  may be IFR
    ''' </summary>
    ''' <remarks></remarks>
    Public FlightIsIFR As Boolean

    ''' <summary>
    ''' Stores the initial state without raising StateChanged or selecting triggers, so
    ''' ActiveTriggers stays empty until the first real state change.
    ''' </summary>
    Public Sub New(InitialState As GPSState)
        _GPSState = InitialState
    End Sub

    Public Property State As GPSState
        Get
            Return _GPSState
        End Get
        Set(value As GPSState)
            ' Assigning the current value does nothing. Otherwise the event fires before the new
            ' value is stored, so handlers that read State still see the old state.
            If value <> _GPSState Then
                PreviousState = _GPSState
                RaiseEvent StateChanged(_GPSState, value)
                _GPSState = value
                Select_State_Triggers(value)
            End If
        End Set
    End Property


    Public Property PreviousState As GPSState
        Get
            Return _PreviousState
        End Get
        Set(value As GPSState)
            _PreviousState = value
        End Set
    End Property

    Public Property ActiveTriggers As New List(Of GPSTrigger)


    Friend Property GPSStateTriggers As New List(Of GPSStateTrigger)

    Dim MinimumAllowableReturnToCourseAngle As Single = 0 'degrees

    Public Sub CheckActiveTriggers()


        Dim f As Reflection.MethodInfo

        Dim tp As Type = Me.GetType()
        ' Walks every registered pair, whatever the current state is. For trigger ReturnedToCourse
        ' the lookup finds CheckReturnedToCourse, and a pair registered twice invokes its method
        ' twice.
        For Each ST In GPSStateTriggers

            Dim Trig As String = System.Enum.GetName(GetType(GPSTrigger), ST.Trigger)

            f = tp.GetMethod("Check" & Trig)
            If f IsNot Nothing Then f.Invoke(Me, Nothing)


        Next


    End Sub

    Public Sub CheckTriggers(State As GPSState, ParamArray Triggers() As GPSTrigger)

        For Each tri In Triggers
            Dim Trig As New GPSStateTrigger
            Trig.State = State
            Trig.Trigger = tri
            GPSStateTriggers.Add(Trig)
        Next

    End Sub

    Friend Sub Select_State_Triggers(value As GPSState)


        ' Registration order is kept, and a state with no registrations leaves ActiveTriggers
        ' empty after the Clear.
        Dim lst = From t As GPSStateTrigger In GPSStateTriggers Where t.State = value
        Dim trigs = From t In lst Select t.Trigger

        ActiveTriggers.Clear()
        If trigs.Count > 0 Then ActiveTriggers.AddRange(trigs.ToArray)


    End Sub

    Public Sub CheckOffApproachCourse()


    End Sub

    Public Sub CheckReturnedToCourse()


    End Sub

    Public Sub CheckOffApproachHeading()


    End Sub

    Public Sub CheckReachedFinalApproachWaypoint()

    End Sub

End Class
