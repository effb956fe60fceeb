' Holds a controller's conversation and flight-tracking state in fields and exposes part of it
' through properties. The constructor stores the window handle, wires the global audio events,
' then builds the phrase set. Assigning ATC also sets m_Airport, which Airport returns and both
' transition-altitude properties read. With no airport set, those properties fall back to the
' aircraft's position, then to ICAO-prefix rules.
Partial Public Class Controller


    Private m_FrmHndle As IntPtr
    ''' <summary>
    ''' Starts at Initialized, so the first real flight state always differs from the stored
    ''' previous one.
    ''' </summary>
    Protected PrevFltState As FlightState = FlightState.Initialized
    Dim mvarValue As Single
    Private m_TimerCounter As Integer
    Private bPhraseSet As Boolean
    Private Const WM_CONTROLLER_MSG As Integer = 1026
    Private m_ATC As ATCController
    ''' <summary>
    ''' These collections are created with the instance, so their property getters return an empty
    ''' list rather than Nothing until a setter replaces them.
    ''' </summary>
    Private m_ControllerInteractionSubjects As New List(Of ControllerInteractionSubject)
    Private m_ControllerFlightStates As New List(Of ControllerFlightState)
    Private m_HandledCalls As New List(Of String)
    Private m_InitialContactComplete As Boolean
    Private m_SpokenRoute As String
    Private m_FullReadback As String
    Private m_HoldShortRunways As String
    Private m_LandingIntention As String
    Private m_TakeoffIntention As String
    Private m_NextCallKey1 As Integer
    Private m_NextCallKey2 As Integer
    Private m_LastRwy As Integer
    Private MsgCounter As Integer
    Private m_ApproachFreqAnnounced As Integer
    Private m_LastQNH As Single
    Private m_NextELTCheck As DateTime
    Private m_CurrentRunwayIndex As Integer
    Private m_CurrentRunway As Runway = Nothing
    Private m_FrequencyChanged As DateTime
    Private m_TowerFreqAnnounced As Integer = 0
    Private m_GroundFreqAnnounced As Integer = 0
    Private m_DepartFreqAnnounced As Integer = 0
    Private m_TotalQNHChange As Single = 0
    ''' <summary>
    ''' Both audio queue slots are typed Object and start holding the boxed integer 0, not Nothing.
    ''' </summary>
    Private m_AudioQ1 As Object = 0
    Private m_AudioQ2 As Object = 0
    Private TimeSinceNormalization As DateTime
    Private m_AvgQNH As Single
    Private m_AvgTAT As Single
    Private m_AvgTIT As Single
    Private m_AvgOAT As Single
    Private m_FirstQNHReading As Boolean = False
    ''' <summary>
    ''' Starts at -1 and is typed Object, so code reading it must convert the value before using it
    ''' as a number.
    ''' </summary>
    Private m_WptSeqIndex As Object = -1
    Private m_WptSeq As FPWpt
    Private m_AirportMoved As Boolean
    Private MoveAirportConfirmationRequested As Boolean
    Private m_TakeoffPosition As Integer
    Private TxWarningIssued As Boolean
    Private m_SavedValue As Single
    Private m_CallsignDB As New Dictionary(Of String, String)
    Private m_ShortCallsignDB As New Dictionary(Of String, String)
    Private m_TACANDB As New Dictionary(Of String, String)
    Private m_CurrentIfrSpeech As String
    Private m_ActiveRwy As Runway
    Private m_ShowTaxiTurn As Integer
    Private m_ExpectedCallsign As TimeSpan
    Private m_ExceptionFlag As Boolean = False
    Private m_CurrentException As Exception
    Private m_LastSpeech As SpeechInteraction
    Private m_LastPosition As GeoPoint
    Private hotHold As TaxiHoldPoint
    Private OFF_MINUTES As DateTime
    Private m_ActiveTraffic As New List(Of simAIAcft)
    Private ActiveTrafficBuffer As New List(Of simAIAcft)
    Private AITraffic As simAIAcft
    Private m_NearbyAircraft As Integer
    Private NoAudioLeft As Boolean
    Private m_AircraftDistance As New Dictionary(Of String, Single)
    Private m_ApproachAltitudeAlert As New Dictionary(Of String, DateTime)

    ''' <summary>
    ''' The handle is stored before any handler is wired or any phrase is built.
    ''' </summary>
    Public Sub New(FrmHandle As IntPtr)

        m_FrmHndle = FrmHandle
        ' Mute and volume events go to the shared speech module, once whatever the number of
        ' controllers made (removing first). Only controller volume changes are handled by this
        ' instance.
        RemoveHandler gAudioMuted, AddressOf modGlobalSpeech.OnAudioMuted
        RemoveHandler gAudioUnmuted, AddressOf modGlobalSpeech.OnAudioUnmuted
        RemoveHandler gAudioVolumeUp, AddressOf modGlobalSpeech.OnAudioVolumeUp
        RemoveHandler gAudioVolumeDown, AddressOf modGlobalSpeech.OnAudioVolumeDown
        AddHandler gAudioMuted, AddressOf modGlobalSpeech.OnAudioMuted
        AddHandler gAudioUnmuted, AddressOf modGlobalSpeech.OnAudioUnmuted
        AddHandler gAudioVolumeUp, AddressOf modGlobalSpeech.OnAudioVolumeUp
        AddHandler gAudioVolumeDown, AddressOf modGlobalSpeech.OnAudioVolumeDown
        AddHandler gControllerVolumeChanged, AddressOf OnControllerVolumeChanged


        ' Runs last, after the window handle and all event handlers are in place.
        CreateControllerPhrases()


    End Sub

    Public Property ATC As ATCController
        Get
            Return m_ATC
        End Get
        Set(cController As ATCController)
            m_ATC = cController
            If cController Is Nothing OrElse cController.Airport Is Nothing Then
                m_Airport = Nothing
            Else
                m_Airport = cController.Apt
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored list itself, so callers that add or remove items change the
    ''' controller's own list. The setter swaps in a different list object.
    ''' </summary>
    Public Property ControllerInteractionSubjects() As List(Of ControllerInteractionSubject)
        Get
            ControllerInteractionSubjects = m_ControllerInteractionSubjects
        End Get
        Set(Value As List(Of ControllerInteractionSubject))
            m_ControllerInteractionSubjects = Value
        End Set
    End Property

    Public Property ControllerFlightStates() As List(Of ControllerFlightState)
        Get
            ControllerFlightStates = m_ControllerFlightStates
        End Get
        Set(Value As List(Of ControllerFlightState))
            m_ControllerFlightStates = Value
        End Set
    End Property

    Public Property HandledCalls() As List(Of String)
        Get
            HandledCalls = m_HandledCalls
        End Get
        Set(Value As List(Of String))
            m_HandledCalls = Value
        End Set
    End Property

    Public Property InitialContactComplete() As Boolean
        Get
            InitialContactComplete = m_InitialContactComplete
        End Get
        Set(Value As Boolean)
            m_InitialContactComplete = Value
        End Set
    End Property

    Public Property SpokenRoute() As String
        Get
            SpokenRoute = m_SpokenRoute
        End Get
        Set(Value As String)
            m_SpokenRoute = Value
        End Set
    End Property

    Public Property FullReadback() As String
        Get
            FullReadback = m_FullReadback
        End Get
        Set(Value As String)
            m_FullReadback = Value
        End Set
    End Property

    Public Property HoldShortRunways() As String
        Get
            HoldShortRunways = m_HoldShortRunways
        End Get
        Set(Value As String)
            m_HoldShortRunways = Value
        End Set
    End Property


    Public Property LandingIntention() As String
        Get
            LandingIntention = m_LandingIntention
        End Get
        Set(Value As String)
            m_LandingIntention = Value
        End Set
    End Property

    Public Property TakeoffIntention() As String
        Get
            TakeoffIntention = m_TakeoffIntention
        End Get
        Set(Value As String)
            m_TakeoffIntention = Value
        End Set
    End Property

    ''' <summary>
    ''' Each rule is tried in order and the first match wins.
    ''' </summary>
    Public ReadOnly Property TransitionAltitude As Integer
        Get
            ' An airport value is used only when it is present and positive, so zero or a missing
            ' value falls through to the next rule.
            If Not Airport Is Nothing AndAlso Airport.TransitionAltitude.HasValue AndAlso Airport.TransitionAltitude > 0 Then Return Airport.TransitionAltitude.Value

            ' With an aircraft present, the nearest transition altitude to its position wins,
            ' called with 150 as the second argument. The ICAO rules below then apply only when no
            ' aircraft exists.
            If Not gAcft Is Nothing Then
                Return FlightData.GetNearestTransitionAltitude(gAcft.Position, 150)
            ElseIf Not Airport Is Nothing AndAlso {"B", "U", "L"}.Contains(CStr(Airport.ICAO_Code.First)) Then
                Return 18000
            ElseIf Not Airport Is Nothing AndAlso Airport.ICAO_Code.Length = 4 Then
                Return 6000
            End If
            ' Reached when there is no airport and no aircraft, or when the code fails both ICAO
            ' tests.
            Return 18000
        End Get
    End Property

    ''' <summary>
    ''' Unlike TransitionAltitude, this returns the airport's value whenever an airport is set, even
    ''' if that value is zero.
    ''' </summary>
    Public ReadOnly Property TransitionFlightLevelAltitude As Integer
        Get
            If Not Airport Is Nothing Then Return Airport.TransitionFlightLevelAltitude
            ' With no airport, the value comes from the current ATC flight's transition level.
            Return gATCFlt.CurrentTransitionFlightLevelAltitude
        End Get
    End Property

    ' Gets Controller's Airport.
    Public ReadOnly Property Airport As Airport
        Get
            ' In this code m_Airport changes only through the ATC setter, so the result follows
            ' the last controller assigned.
            Return m_Airport
        End Get
    End Property


End Class
