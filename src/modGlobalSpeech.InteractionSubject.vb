Partial Public Module modGlobalSpeech

    ' Subject keys of the flight swap values and pilot grammar (see Data/PilotGrammar.grxml).
    Public Const SST_Destination As String = "destination"
    Public Const SST_Altitude As String = "altitude"
    Public Const SST_Squawk As String = "squawk"
    Public Const SST_VFRAltitude As String = "vfr_altitude"
    Public Const SST_VFRFrequency As String = "vfr_frequency"
    Public Const SST_VFRCurrentAirport As String = "vfr_current_airport"
    Public Const SST_OriginatingAirport As String = "originating_airport"
    Public Const SST_CallingController As String = "calling_controller"

    Public Enum MessageDirection
        PilotToController
        ControllerToPilot
    End Enum

    ''' <summary>
    ''' One subject a controller type answers for one interaction type, e.g. Ground / Request /
    ''' "taxi". Controller.CreateControllerPhrases fills the list; GetControllerInteractions picks the
    ''' entries that match a pilot call, and the grammar windows list them.
    ''' </summary>
    Public Class ControllerInteractionSubject
        Public Property CtlrType As ATCControllerType
        Public Property InteractionType As SpeechInteractionType
        Public Property Subject As String
        ''' <summary>Who speaks the subject: the pilot (the default) or the controller.</summary>
        Public Property MsgDirection As MessageDirection = MessageDirection.PilotToController

        Public Sub New()
        End Sub

        Public Sub New(ControllerType As ATCControllerType, Type As SpeechInteractionType, SubjectName As String)
            CtlrType = ControllerType
            InteractionType = Type
            Subject = SubjectName
        End Sub

        ' The grammar windows read the same three values under these names.
        Public Property ControllerType As ATCControllerType
            Get
                Return CtlrType
            End Get
            Set(value As ATCControllerType)
                CtlrType = value
            End Set
        End Property
        Public Property ControllerContext As ATCControllerType
            Get
                Return CtlrType
            End Get
            Set(value As ATCControllerType)
                CtlrType = value
            End Set
        End Property
        Public Property Controller As ATCControllerType
            Get
                Return CtlrType
            End Get
            Set(value As ATCControllerType)
                CtlrType = value
            End Set
        End Property
        Public ReadOnly Property ControllerName As ATCControllerType
            Get
                Return CtlrType
            End Get
        End Property
        Public Property Type As SpeechInteractionType
            Get
                Return InteractionType
            End Get
            Set(value As SpeechInteractionType)
                InteractionType = value
            End Set
        End Property
        Public Property SubjectName As String
            Get
                Return Subject
            End Get
            Set(value As String)
                Subject = value
            End Set
        End Property
        Public Property Name As String
            Get
                Return Subject
            End Get
            Set(value As String)
                Subject = value
            End Set
        End Property
    End Class

End Module
