' Models one controller frequency as a stored entity whose nullable columns (Type, Frequency,
' UserModified) are also offered as non-nullable views that read null as the type's default, so
' callers need no null checks. Every kind test goes through TypeIn, which matches the stored Type
' against lists that include the combined kinds, so one controller can pass several tests.
' TypeCode, Category and Range are built from those tests in a fixed order where the first match
' wins. Apt resolves the airport from the navigation link or the global airport data, and RadioID
' builds on it. The run-time members fall back to the global flight plan and flight until they are
' set.
Imports System.ComponentModel.DataAnnotations.Schema

''' <summary>
''' A controller (frequency) of an airport, or of an airspace for centres. Type, Frequency and
''' Airport are stored; ControllerType, Freq and Apt read the same values. The voice and phrase
''' members hold the state the speech code keeps per controller while it talks.
''' What is not stored is marked NotMapped, which the bulk inserts leave out.
''' </summary>
Partial Public Class ATCController
    ''' <summary>
    ''' Position and Airspaces start non-null, so a new controller can take coordinates or airspaces
    ''' at once. The Position_Latitude and Position_Longitude setters still recreate Position if it
    ''' is later set to Nothing.
    ''' </summary>
    Public Sub New()
        Me.Position = New GeoPoint
        Me.Airspaces = New HashSet(Of Airspace)
    End Sub

#Region "Stored"
    Public Property Id As Integer
    Public Property Name As String
    ''' <summary>
    ''' Nullable. ControllerType reads null as the enum's zero value, but TypeIn treats null as no
    ''' kind at all, so a typeless controller fails every kind test.
    ''' </summary>
    Public Property Type As ATCControllerType?
    ''' <summary>
    ''' Nullable. Freq, FreqFull and SectorFrequency all read null as 0.
    ''' </summary>
    Public Property Frequency As Single?
    ''' <summary>ICAO code of the controller's airport (for centres: the centre's code).</summary>
    Public Property ICAO As String
    ''' <summary>Facility code, e.g. ZOA for Oakland Center.</summary>
    Public Property Code As String
    ''' <summary>Facility title, e.g. Oakland ARTCC.</summary>
    Public Property Title As String
    Public Property UserModified As Boolean?
    Public Property Airport_Id As Integer?
    Public Property Position As GeoPoint

    Public Overridable Property Airport As Airport
    Public Overridable Property Airspaces As ICollection(Of Airspace)
#End Region

#Region "Other names of the stored values"
    <NotMapped>
    Public Property Freq As Single
        Get
            ' Assigning through Freq always stores a value, so Frequency is no longer null after
            ' any write here.
            Return Frequency.GetValueOrDefault
        End Get
        Set(value As Single)
            Frequency = value
        End Set
    End Property

    Public ReadOnly Property FreqFull As Single
        Get
            Return Frequency.GetValueOrDefault
        End Get
    End Property

    ''' <summary>The frequency to three decimals, as sector frequencies are compared.</summary>
    Public ReadOnly Property SectorFrequency As Decimal
        Get
            ' The Single is converted to Decimal, then rounded with Math.Round's default to-even
            ' rule. For example, a stored 118.0125 becomes 118.012, not 118.013.
            Return Math.Round(CDec(Frequency.GetValueOrDefault), 3)
        End Get
    End Property

    <NotMapped>
    Public Property ControllerType As ATCControllerType
        Get
            ' A null Type reads as the enum's zero value, so TypeName and Owner report that kind
            ' even though every Is... test returns False.
            Return Type.GetValueOrDefault
        End Get
        Set(value As ATCControllerType)
            Type = value
        End Set
    End Property

    ''' <summary>The role that owns the flights this controller works.</summary>
    Public ReadOnly Property Owner As ATCControllerType
        Get
            Return ControllerType
        End Get
    End Property

    Public ReadOnly Property ControllerPosition As GeoPoint
        Get
            Return Position
        End Get
    End Property

    <NotMapped>
    Public Property AptICAO As String
        Get
            Return ICAO
        End Get
        Set(value As String)
            ICAO = value
        End Set
    End Property

    Public ReadOnly Property AirportIdent As String
        Get
            Return ICAO
        End Get
    End Property

    ''' <summary>The controller's airport: the linked one, else the airport of its ICAO code.</summary>
    Public ReadOnly Property Apt As Airport
        Get
            ' The linked Airport takes precedence. The ICAO lookup runs only once the global
            ' airport list exists, so reading Apt before airport data is loaded gives Nothing
            ' instead of calling GetAirport.
            If Airport IsNot Nothing Then Return Airport
            If String.IsNullOrEmpty(ICAO) OrElse FlightData.Airports Is Nothing Then Return Nothing
            Return FlightData.GetAirport(ICAO, False, False)
        End Get
    End Property

    Public ReadOnly Property ParentAirport As Airport
        Get
            Return Apt
        End Get
    End Property

    <NotMapped>
    Public Property UserModifiedCtrlr As Boolean
        Get
            Return UserModified.GetValueOrDefault
        End Get
        Set(value As Boolean)
            UserModified = value
        End Set
    End Property

    Public Property Position_Latitude As Double
        Get
            ' A missing Position or latitude reads as 0, so an unset coordinate looks the same as
            ' one on the equator.
            If Position Is Nothing OrElse Position.Latitude Is Nothing Then Return 0
            Return Position.Latitude.Value
        End Get
        Set(value As Double)
            If Position Is Nothing Then Position = New GeoPoint
            ' The Double is narrowed to Single, which keeps only about seven significant digits.
            ' For example, 37.6188056 is stored as roughly 37.61881.
            Position.Latitude = CSng(value)
        End Set
    End Property

    Public Property Position_Longitude As Double
        Get
            If Position Is Nothing OrElse Position.Longitude Is Nothing Then Return 0
            Return Position.Longitude.Value
        End Get
        Set(value As Double)
            If Position Is Nothing Then Position = New GeoPoint
            Position.Longitude = CSng(value)
        End Set
    End Property
#End Region

#Region "Names"
    ''' <summary>The kind of controller as spoken, e.g. Tower.</summary>
    Public ReadOnly Property TypeName As String
        Get
            ' Built from ControllerType, so a null Type gives the spoken name of the enum's zero
            ' value.
            Return SpokenATCControllerType(ControllerType)
        End Get
    End Property

    ''' <summary>Short code of the kind, as the recorded-audio folders are named.</summary>
    Public ReadOnly Property TypeCode As String
        Get
            ' The tests run in order and the first match wins, so a combined kind takes its
            ' earliest code. Clr_Gnd_Twr gives DEL, Gnd_Twr gives GND, Twr_Uni gives TWR and
            ' Twr_FSS gives TWR. Kinds no test catches, such as Information or RadarDirector, fall
            ' through to the enum name in upper case.
            If IsATIS Then Return "ATIS"
            If IsClrDel() Then Return "DEL"
            If IsGround() Then Return "GND"
            If IsTower Then Return "TWR"
            If IsApproach Then Return "APP"
            If IsDeparture Then Return "DEP"
            If IsCenter Then Return "CTR"
            If IsFSS Then Return "FSS"
            If IsUnicom OrElse IsCTAF OrElse IsMulticom Then Return "UNI"
            Return ControllerType.ToString.ToUpper
        End Get
    End Property

    ''' <summary>The facility name as spoken, e.g. "San Francisco Tower".</summary>
    Public ReadOnly Property SpokenName As String
        Get
            ' A Name of "San Francisco" with TypeName "Tower" gives "San Francisco Tower". A Name
            ' of "Oakland TOWER" already contains the kind (compared without case), so it is
            ' returned unchanged. An empty or Nothing Name gives just the kind.
            Dim n = If(Name, "").Trim
            Dim t = TypeName
            If n.Length = 0 Then Return t
            If t.Length = 0 OrElse n.IndexOf(t, StringComparison.OrdinalIgnoreCase) >= 0 Then Return n
            Return n & " " & t
        End Get
    End Property

    Public ReadOnly Property FullName As String
        Get
            Return SpokenName
        End Get
    End Property

    ''' <summary>Airport code and kind, e.g. "KSFO Tower".</summary>
    Public ReadOnly Property ShortName As String
        Get
            ' Without an ICAO code, ShortName falls back to the full spoken name rather than a
            ' bare kind.
            If String.IsNullOrEmpty(ICAO) Then Return SpokenName
            Return ICAO & " " & TypeName
        End Get
    End Property

    Public ReadOnly Property ShortNameAndFreq As String
        Get
            ' The frequency always gets three decimals, e.g. 118.7 becomes "KSFO Tower 118.700".
            ' The decimal separator follows the current culture.
            Return ShortName & " " & Freq.ToString("0.000")
        End Get
    End Property

    Public ReadOnly Property SpokenFreq As String
        Get
            Return GenerateFrequecyPhonetic(Freq)
        End Get
    End Property

    Public ReadOnly Property SpokenFrequency As String
        Get
            Return SpokenFreq
        End Get
    End Property

    ''' <summary>Order of the kinds as listed: information, clearance, ground, tower, departure, approach, centre.</summary>
    Public ReadOnly Property Category As Integer
        Get
            ' First match wins, so combined kinds sort by their earliest group. Info_Twr gives 1,
            ' Clr_Gnd_Twr gives 2, Twr_Apr and Twr_FSS give 4. Anything unmatched, including a
            ' null Type, sorts last at 9.
            If IsATIS OrElse IsInfo Then Return 1
            If IsClrDel() Then Return 2
            If IsGround() Then Return 3
            If IsTower OrElse IsCTAF OrElse IsUnicom OrElse IsMulticom Then Return 4
            If IsDeparture Then Return 5
            If IsApproach OrElse IsRadarDirector Then Return 6
            If IsCenter Then Return 7
            If IsFSS Then Return 8
            Return 9
        End Get
    End Property

    ''' <summary>Radio range in NM by kind of controller.</summary>
    Public ReadOnly Property Range As Single
        Get
            ' First match wins. Twr_FSS gets 250 through IsFSS, Twr_Apr gets 100 through
            ' IsApproach, and Arrival_ATIS gets 60. Ground, clearance and any unmatched or null
            ' kind fall to 20.
            If IsCenter OrElse IsFSS Then Return 250
            If IsApproach OrElse IsDeparture OrElse IsRadarDirector Then Return 100
            If IsATIS Then Return 60
            If IsTower OrElse IsCTAF OrElse IsUnicom OrElse IsMulticom OrElse IsInfo Then Return 40
            Return 20
        End Get
    End Property

    ''' <summary>The user-defined controllers' file line: AptICAO,Name,Type,Frequency,Lat,Lon.</summary>
    Public Function ToCSV() As String
        ' The name is quoted only when it contains a comma, and any quotes inside it are then
        ' doubled. A name with quotes but no comma is written as is. The kind is written as the
        ' enum's integer value, and a Nothing AptICAO becomes an empty first field.
        Dim n = If(Name, "")
        If n.Contains(",") Then n = """" & n.Replace("""", """""") & """"
        Return String.Join(",", {AptICAO, n, CInt(ControllerType).ToString, Freq.ToString, Position_Latitude.ToString, Position_Longitude.ToString})
    End Function
#End Region

#Region "Kinds"
    ''' <summary>Whether the controller serves as the given kind (Tower includes the combined tower kinds, and so on).</summary>
    Default Public ReadOnly Property IsType(CtlrType As ATCControllerType) As Boolean
        Get
            ' Used as the default property, e.g. ctlr(ATCControllerType.Tower). The listed kinds
            ' map to the broad tests. Every other kind, including Information and CTAF, needs an
            ' exact match, so Info_Twr passes for Tower but not for Information.
            Select Case CtlrType
                Case ATCControllerType.Tower : Return IsTower
                Case ATCControllerType.Ground : Return IsGround()
                Case ATCControllerType.ClearanceDelivery : Return IsClrDel()
                Case ATCControllerType.Approach : Return IsApproach
                Case ATCControllerType.Departure : Return IsDeparture
                Case ATCControllerType.Center : Return IsCenter
                Case ATCControllerType.ATIS : Return IsATIS
                Case ATCControllerType.FSS : Return IsFSS
                Case ATCControllerType.UNICOM : Return IsUnicom
                Case ATCControllerType.RadarDirector : Return IsRadarDirector
            End Select
            Return TypeIn(CtlrType)
        End Get
    End Property

    Private Function TypeIn(ParamArray Types() As ATCControllerType) As Boolean
        ' Contains compares against the stored value only when Type has one; a null Type matches
        ' nothing.
        Return Type.HasValue AndAlso Types.Contains(Type.Value)
    End Function

    Public ReadOnly Property IsTower As Boolean
        Get
            ' Because of the combined kinds, one controller can pass several tests; Clr_Gnd_Twr
            ' passes IsTower, IsGround and IsClrDel.
            Return TypeIn(ATCControllerType.Tower, ATCControllerType.Gnd_Twr, ATCControllerType.Twr_Uni, ATCControllerType.Clr_Twr,
                          ATCControllerType.Info_Twr, ATCControllerType.Twr_FSS, ATCControllerType.Clr_Gnd_Twr, ATCControllerType.Twr_Apr, ATCControllerType.Twr_Dep)
        End Get
    End Property

    Public Function IsGround() As Boolean
        Return TypeIn(ATCControllerType.Ground, ATCControllerType.Clr_Gnd, ATCControllerType.Gnd_Twr, ATCControllerType.Clr_Gnd_Twr)
    End Function

    Public Function IsClrDel() As Boolean
        Return TypeIn(ATCControllerType.ClearanceDelivery, ATCControllerType.Clr_PreTaxi, ATCControllerType.Remote_ClrDel,
                      ATCControllerType.Clr_Gnd, ATCControllerType.Clr_Gnd_Twr, ATCControllerType.Clr_Twr)
    End Function

    ''' <summary>
    ''' Exact-kind tests, unlike IsTower, IsGround and IsClrDel, which also accept the combined
    ''' kinds.
    ''' </summary>
    Public ReadOnly Property IsTowerController As Boolean
        Get
            Return TypeIn(ATCControllerType.Tower)
        End Get
    End Property

    Public ReadOnly Property IsGroundController As Boolean
        Get
            Return TypeIn(ATCControllerType.Ground)
        End Get
    End Property

    Public ReadOnly Property IsClearanceController As Boolean
        Get
            ' Accepts the clearance-only variants but not Clr_Gnd, Clr_Twr or Clr_Gnd_Twr, which
            ' IsClrDel does accept.
            Return TypeIn(ATCControllerType.ClearanceDelivery, ATCControllerType.Clr_PreTaxi, ATCControllerType.Remote_ClrDel)
        End Get
    End Property

    Public ReadOnly Property IsApproach As Boolean
        Get
            ' TerminalControlArea and Twr_Apr count as approach, so they also get code APP where
            ' no earlier test matches.
            Return TypeIn(ATCControllerType.Approach, ATCControllerType.App_Dep, ATCControllerType.Twr_Apr, ATCControllerType.TerminalControlArea)
        End Get
    End Property

    Public ReadOnly Property IsArrival As Boolean
        Get
            Return IsApproach
        End Get
    End Property

    Public ReadOnly Property IsDeparture As Boolean
        Get
            Return TypeIn(ATCControllerType.Departure, ATCControllerType.App_Dep, ATCControllerType.Twr_Dep)
        End Get
    End Property

    Public ReadOnly Property IsCenter As Boolean
        Get
            ' The All kind counts as a centre.
            Return TypeIn(ATCControllerType.Center, ATCControllerType.All)
        End Get
    End Property

    Public ReadOnly Property IsRadarDirector As Boolean
        Get
            Return TypeIn(ATCControllerType.RadarDirector, ATCControllerType.RadarControl, ATCControllerType.AirportRadarControl)
        End Get
    End Property

    Public ReadOnly Property IsInfo As Boolean
        Get
            Return TypeIn(ATCControllerType.Information, ATCControllerType.Info_Twr, ATCControllerType.Info_FIS)
        End Get
    End Property

    Public ReadOnly Property IsFSS As Boolean
        Get
            Return TypeIn(ATCControllerType.FSS, ATCControllerType.Twr_FSS)
        End Get
    End Property

    Public ReadOnly Property IsATIS As Boolean
        Get
            ' AWOS and ASOS count as ATIS here, so every IsASAT controller also gets code ATIS,
            ' category 1 and range 60.
            Return TypeIn(ATCControllerType.ATIS, ATCControllerType.Arrival_ATIS, ATCControllerType.AWOS, ATCControllerType.ASOS)
        End Get
    End Property

    ''' <summary>An automated weather station (AWOS or ASOS).</summary>
    Public ReadOnly Property IsASAT As Boolean
        Get
            Return TypeIn(ATCControllerType.AWOS, ATCControllerType.ASOS)
        End Get
    End Property

    Public ReadOnly Property IsCTAF As Boolean
        Get
            Return TypeIn(ATCControllerType.CTAF)
        End Get
    End Property

    Public ReadOnly Property IsUnicom As Boolean
        Get
            Return TypeIn(ATCControllerType.UNICOM, ATCControllerType.Twr_Uni)
        End Get
    End Property

    Public ReadOnly Property IsMulticom As Boolean
        Get
            Return TypeIn(ATCControllerType.MULTICOM)
        End Get
    End Property
#End Region

#Region "Run-time state"
    ''' <summary>The airport the controller serves and the bearing from it to the controller.</summary>
    Public ReadOnly Property RadioID As ATCRadioID
        Get
            ' Apt is read once into a, because each read may repeat the airport lookup.
            Dim a = Apt
            Dim angle As Single = 0
            ' The bearing is computed only when both positions exist and are not empty. Otherwise
            ' RadialAngle stays 0, which reads the same as a due-north bearing.
            If a IsNot Nothing AndAlso a.Position IsNot Nothing AndAlso Not a.Position.IsEmpty AndAlso Position IsNot Nothing AndAlso Not Position.IsEmpty Then
                angle = Geo.GetTrueCourseDegrees(a.Position, Position)
            End If
            Return New ATCRadioID With {.AssociatedAirport = a, .RadialAngle = angle}
        End Get
    End Property

    Private _IsDestinationController As Boolean?
    ''' <summary>Whether the controller belongs to the flight plan's destination, unless set.</summary>
    <NotMapped>
    Public Property IsDestinationController As Boolean
        Get
            ' Once set, the stored value is always returned. Until then, it is recomputed on every
            ' read from the global flight plan's destination, compared without case.
            If _IsDestinationController.HasValue Then Return _IsDestinationController.Value
            Return gATCFlightPlan IsNot Nothing AndAlso Not String.IsNullOrEmpty(ICAO) AndAlso
                   String.Equals(gATCFlightPlan.DestinationAirportICAOCode, ICAO, StringComparison.OrdinalIgnoreCase)
        End Get
        Set(value As Boolean)
            _IsDestinationController = value
        End Set
    End Property

    <NotMapped>
    Public Property CurrentVoiceName As String
    <NotMapped>
    Public Property CurrentVoiceRate As Integer
    ''' <summary>
    ''' Per-controller speech settings, not stored. Volume starts at 100 and gender starts as
    ''' NotSet.
    ''' </summary>
    <NotMapped>
    Public Property CurrentVoiceVolume As Integer = 100
    <NotMapped>
    Public Property CurrentVoiceGender As System.Speech.Synthesis.VoiceGender = System.Speech.Synthesis.VoiceGender.NotSet

    Private _PreferredSpokenUserCallSign As String
    ''' <summary>The user's call sign as this controller says it; the flight's spoken call sign unless set.</summary>
    <NotMapped>
    Public Property PreferredSpokenUserCallSign As String
        Get
            ' An empty string counts as unset. The fallback is read from the global flight on each
            ' access, and gives "" when there is no flight.
            If Not String.IsNullOrEmpty(_PreferredSpokenUserCallSign) Then Return _PreferredSpokenUserCallSign
            If gATCFlt Is Nothing Then Return ""
            Return gATCFlt.SpokenCallSign
        End Get
        Set(value As String)
            _PreferredSpokenUserCallSign = value
        End Set
    End Property

    ''' <summary>
    ''' Per-controller phrase text, not stored, starting from these English defaults.
    ''' </summary>
    <NotMapped>
    Public Property PhraseWilco As String = "Wilco"
    <NotMapped>
    Public Property Phrase_Expect As String = "Expect"
    <NotMapped>
    Public Property Phrase_SequenceToLand As String = "Sequence to land"
#End Region

End Class

''' <summary>The airport a controller serves and the true bearing from it to the controller.</summary>
Public Class ATCRadioID
    ''' <summary>
    ''' The airport from the controller's Apt, or Nothing when it has none.
    ''' </summary>
    Public Property AssociatedAirport As Airport
    ''' <summary>
    ''' True course in degrees from the airport to the controller, or 0 when either position is
    ''' missing or empty.
    ''' </summary>
    Public Property RadialAngle As Single
End Class
