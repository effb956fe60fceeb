' The names of the calls and call values the speech interactions carry (subject names and
' values compared in Controller.ProcessVerbs), read as My.UIText.X. Each text is its own name.

Namespace My

    ''' <summary>
    ''' Because this is a Module, its members are also promoted into the My namespace, so
    ''' APP_CALL_FOR_LANDING resolves unqualified within it. HideModuleName only keeps the module
    ''' name out of IntelliSense listings under My.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module UIText

        ''' <summary>
        ''' Each entry is a property returning a literal rather than a Const, so it can't serve
        ''' where VB needs a constant expression. The entries are in alphabetical order, which has
        ''' no effect on lookup.
        ''' </summary>
        Friend ReadOnly Property APP_CALL_FOR_LANDING() As String
            Get
                Return "APP_CALL_FOR_LANDING"
            End Get
        End Property

        ''' <summary>
        ''' BUSY_REPEAT is the tail of CALL_BUSY_REPEAT. An EndsWith or Contains test for
        ''' "BUSY_REPEAT" would also accept "CALL_BUSY_REPEAT"; only a whole-string comparison keeps
        ''' the two apart.
        ''' </summary>
        Friend ReadOnly Property BUSY_REPEAT() As String
            Get
                Return "BUSY_REPEAT"
            End Get
        End Property

        Friend ReadOnly Property CALL_ATC_NAME_SPOKEN() As String
            Get
                Return "CALL_ATC_NAME_SPOKEN"
            End Get
        End Property

        ''' <summary>
        ''' CALL_ATC_NAME_SPOKEN is a prefix of CALL_ATC_NAME_SPOKEN_STANDBY, so a StartsWith test
        ''' for the shorter name matches both.
        ''' </summary>
        Friend ReadOnly Property CALL_ATC_NAME_SPOKEN_STANDBY() As String
            Get
                Return "CALL_ATC_NAME_SPOKEN_STANDBY"
            End Get
        End Property

        Friend ReadOnly Property CALL_BUSY_REPEAT() As String
            Get
                Return "CALL_BUSY_REPEAT"
            End Get
        End Property

        Friend ReadOnly Property CALL_CONTACT_APP() As String
            Get
                Return "CALL_CONTACT_APP"
            End Get
        End Property

        ''' <summary>
        ''' The CALL_CONTACT_APP entries nest the same way: CALL_CONTACT_APP begins both
        ''' CALL_CONTACT_APP_CREW_CONFIRM and CALL_CONTACT_APP_INIT.
        ''' </summary>
        Friend ReadOnly Property CALL_CONTACT_APP_CREW_CONFIRM() As String
            Get
                Return "CALL_CONTACT_APP_CREW_CONFIRM"
            End Get
        End Property

        Friend ReadOnly Property CALL_CONTACT_APP_INIT() As String
            Get
                Return "CALL_CONTACT_APP_INIT"
            End Get
        End Property

        Friend ReadOnly Property CALL_CONTACT_GROUND_INIT() As String
            Get
                Return "CALL_CONTACT_GROUND_INIT"
            End Get
        End Property

        Friend ReadOnly Property CALL_CTOWER_CONTROL() As String
            Get
                Return "CALL_CTOWER_CONTROL"
            End Get
        End Property

        ''' <summary>
        ''' Names are kept exactly as written, TONLAND included, because each value is the name
        ''' itself. Editing the spelling of a name changes the value it carries.
        ''' </summary>
        Friend ReadOnly Property CALL_CTOWER_REQUEST_BACKTRACK_TONLAND() As String
            Get
                Return "CALL_CTOWER_REQUEST_BACKTRACK_TONLAND"
            End Get
        End Property

        Friend ReadOnly Property CALL_FOR_TAKEOFF() As String
            Get
                Return "CALL_FOR_TAKEOFF"
            End Get
        End Property

        ''' <summary>
        ''' The three CONTACT_VIEWS names differ only in their final digit, 1 to 3.
        ''' </summary>
        Friend ReadOnly Property CALL_GROUND_CONTROL_CONTACT_VIEWS_1() As String
            Get
                Return "CALL_GROUND_CONTROL_CONTACT_VIEWS_1"
            End Get
        End Property

        Friend ReadOnly Property CALL_GROUND_CONTROL_CONTACT_VIEWS_2() As String
            Get
                Return "CALL_GROUND_CONTROL_CONTACT_VIEWS_2"
            End Get
        End Property

        Friend ReadOnly Property CALL_GROUND_CONTROL_CONTACT_VIEWS_3() As String
            Get
                Return "CALL_GROUND_CONTROL_CONTACT_VIEWS_3"
            End Get
        End Property

        Friend ReadOnly Property CALL_GROUND_CONTROL_LOADED_AND_REQUEST_TAXI_START() As String
            Get
                Return "CALL_GROUND_CONTROL_LOADED_AND_REQUEST_TAXI_START"
            End Get
        End Property

        Friend ReadOnly Property CALL_GROUND_CONTROL_PARKING_REVIEW() As String
            Get
                Return "CALL_GROUND_CONTROL_PARKING_REVIEW"
            End Get
        End Property

        Friend ReadOnly Property CALL_GROUND_CONTROL_REQUEST_TAXI_START_PARKING() As String
            Get
                Return "CALL_GROUND_CONTROL_REQUEST_TAXI_START_PARKING"
            End Get
        End Property

        Friend ReadOnly Property CALL_GROUND_CONTROL_REQUEST_TAXI_START_RUNWAY_VIEWS() As String
            Get
                Return "CALL_GROUND_CONTROL_REQUEST_TAXI_START_RUNWAY_VIEWS"
            End Get
        End Property

        ''' <summary>
        ''' CALL_GROUND_CONTROL_SHUTDOWN is a prefix of CALL_GROUND_CONTROL_SHUTDOWN_CARGO, and
        ''' SHUTDOWN is a prefix of SHUTDOWN_CARGO. The cargo variants need whole-string matching to
        ''' stay distinct.
        ''' </summary>
        Friend ReadOnly Property CALL_GROUND_CONTROL_SHUTDOWN() As String
            Get
                Return "CALL_GROUND_CONTROL_SHUTDOWN"
            End Get
        End Property

        Friend ReadOnly Property CALL_GROUND_CONTROL_SHUTDOWN_CARGO() As String
            Get
                Return "CALL_GROUND_CONTROL_SHUTDOWN_CARGO"
            End Get
        End Property

        Friend ReadOnly Property CALL_LOG_ON() As String
            Get
                Return "CALL_LOG_ON"
            End Get
        End Property

        Friend ReadOnly Property CALL_READY_FOR_APPROACH_LNAV() As String
            Get
                Return "CALL_READY_FOR_APPROACH_LNAV"
            End Get
        End Property

        Friend ReadOnly Property CALL_READY_FOR_DEPARTURE() As String
            Get
                Return "CALL_READY_FOR_DEPARTURE"
            End Get
        End Property

        Friend ReadOnly Property CALL_READY_FOR_IMMEDIATE_DEPARTURE() As String
            Get
                Return "CALL_READY_FOR_IMMEDIATE_DEPARTURE"
            End Get
        End Property

        Friend ReadOnly Property CALL_RUNWAYS() As String
            Get
                Return "CALL_RUNWAYS"
            End Get
        End Property

        Friend ReadOnly Property CALL_TAKE_A_SHORT_BREAK() As String
            Get
                Return "CALL_TAKE_A_SHORT_BREAK"
            End Get
        End Property

        Friend ReadOnly Property CALL_UPDATE() As String
            Get
                Return "CALL_UPDATE"
            End Get
        End Property

        ''' <summary>
        ''' DEPARTURE is contained in several longer names here: READY_FOR_DEPARTURE,
        ''' CALL_READY_FOR_DEPARTURE and their IMMEDIATE forms. A Contains test for it would match
        ''' all of them.
        ''' </summary>
        Friend ReadOnly Property DEPARTURE() As String
            Get
                Return "DEPARTURE"
            End Get
        End Property

        Friend ReadOnly Property PARKING_BRAKE() As String
            Get
                Return "PARKING_BRAKE"
            End Get
        End Property

        ''' <summary>
        ''' PARKING_BRAKE is the start of PARKING_BRAKE_RELEASED. They are separate values, and a
        ''' prefix test can't distinguish them.
        ''' </summary>
        Friend ReadOnly Property PARKING_BRAKE_RELEASED() As String
            Get
                Return "PARKING_BRAKE_RELEASED"
            End Get
        End Property

        ''' <summary>
        ''' READY_FOR_DEPARTURE, READY_FOR_IMMEDIATE_DEPARTURE and TAKE_A_SHORT_BREAK each also
        ''' appear with a CALL_ prefix above. The two forms are different values; for example,
        ''' "READY_FOR_DEPARTURE" never equals "CALL_READY_FOR_DEPARTURE".
        ''' </summary>
        Friend ReadOnly Property READY_FOR_DEPARTURE() As String
            Get
                Return "READY_FOR_DEPARTURE"
            End Get
        End Property

        Friend ReadOnly Property READY_FOR_IMMEDIATE_DEPARTURE() As String
            Get
                Return "READY_FOR_IMMEDIATE_DEPARTURE"
            End Get
        End Property

        Friend ReadOnly Property SHUTDOWN() As String
            Get
                Return "SHUTDOWN"
            End Get
        End Property

        Friend ReadOnly Property SHUTDOWN_CARGO() As String
            Get
                Return "SHUTDOWN_CARGO"
            End Get
        End Property

        Friend ReadOnly Property TAKE_A_SHORT_BREAK() As String
            Get
                Return "TAKE_A_SHORT_BREAK"
            End Get
        End Property
    End Module
End Namespace
