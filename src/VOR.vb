' Models a navaid with position, frequency, type and DMEs. Position_Latitude and
' Position_Longitude read the GeoPoint as Double, giving 0.0 when absent, and RangeNM reads 195,
' 95 or 30 by Type while its setter stores value times 1852 in Range. SpokenName is derived from
' Name and cached once non-empty: separators become spaces, characters outside A–z and space are
' dropped, and words are capitalized and deduplicated when there are several or one exceeds three
' letters, before FixName. DistanceTo gives Single.MaxValue when either point lacks coordinates,
' so WithinRange fails. Equals and GetHashCode use Frequency and Identifier, and DME reads the
' first DMEs item.
Partial Public Class VOR

    Public Property Id As Integer
    Public Property Name As String
    Public Property MagVar As Nullable(Of Single)
    Public Property Identifier As String
    Public Property Type As Nullable(Of VORILSType)
    Public Property Elevation As Nullable(Of Single)
    Public Property Range As Single?
    Public Property Frequency As Single?
    Public Property DMEOnly As Boolean?
    Public Property DMEPresent As Boolean?
    Public Property Airport_ICAO As String
    Public Property UserModified As Boolean?
    Public Property CountryCode As String
    Public Property Position As New GeoPoint
    Public Overridable Property DMEs As ICollection(Of DME) = New HashSet(Of DME)
    <Xml.Serialization.XmlIgnore>
    Public Property RoutingScore As Double

    Public Property Position_Longitude As Double
        Get
            If Position Is Nothing Then Return 0.0
            If Position.Longitude Is Nothing Then Return 0.0

            Return Position.Longitude.Value
        End Get
        Set(value As Double)
            Position.Longitude = CSng(value)
        End Set
    End Property

    Public Property Position_Latitude As Double
        Get
            If Position Is Nothing Then Return 0.0
            If Position.Latitude Is Nothing Then Return 0.0

            Return Position.Latitude.Value
        End Get
        Set(value As Double)
            Position.Latitude = CSng(value)
        End Set
    End Property

    <Xml.Serialization.XmlIgnore>
    Public Property RangeNM As Integer
        Get
            Select Case Type
                Case VORILSType.VOR_LDME
                    Return 195
                Case VORILSType.VOR_MDME
                    Return 95
                Case VORILSType.VOR_SDME
                    Return 30
            End Select

            'Standard VOR
            Return 30
        End Get
        Set(value As Integer)
            Range = CInt(value * 1852)
        End Set
    End Property

    Public ReadOnly Property FullNameStacked As String
        Get
            Return Me.Identifier & " - " & Me.SpokenName
        End Get
    End Property


    Public ReadOnly Property FullName As String
        Get
            Return Me.Identifier & ": " & Me.SpokenName
        End Get
    End Property

    Dim _SpokenName As String

    Public ReadOnly Property SpokenName As String
        Get
            If String.IsNullOrEmpty(_SpokenName) Then
                Try
                    If Not String.IsNullOrWhiteSpace(Me.Name) Then
                        Dim chars() As Char = Me.Name.Replace(": ", " ").Replace("-", " ").ToCharArray()
                        Dim filteredChars = chars.Where(Function(c) (c >= "A"c AndAlso c <= "z"c) OrElse c = " "c)
                        Dim sb As New System.Text.StringBuilder
                        sb.Append(filteredChars.ToArray())

                        Dim FN As String = sb.ToString().ToLower()
                        Dim parts() As String = FN.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)

                        If parts.Count > 1 OrElse parts(0).Length > 3 Then
                            Dim ns As List(Of String) = parts.Select(Function(o As String) Char.ToUpper(o(0)) & o.Substring(1).ToLower()).Distinct().ToList()
                            FN = String.Join(" ", ns)
                        Else
                            FN = parts(0)
                        End If
                        _SpokenName = FixName(FN)
                    Else
                        _SpokenName = ""
                    End If

                Catch ex As Exception
                    Trace.WriteLine("Invalid Name: ")
                    Trace.WriteLine(ex.ToString())
                    _SpokenName = ""
                End Try
            End If

            Return _SpokenName
        End Get
    End Property

    Default Public ReadOnly Property DistanceTo(Pos As GeoPoint) As Single
        Get
            If Me.Position Is Nothing Then Return Single.MaxValue
            If Me.Position.Latitude Is Nothing Then Return Single.MaxValue
            If Me.Position.Longitude Is Nothing Then Return Single.MaxValue

            If Pos Is Nothing Then Return Single.MaxValue
            If Pos.Latitude Is Nothing Then Return Single.MaxValue
            If Pos.Longitude Is Nothing Then Return Single.MaxValue

            Return Pos.DistanceTo(Me.Position)
        End Get
    End Property

    Public ReadOnly Property WithinRange(pos As GeoPoint, Range As Single) As Boolean
        Get
            Return Me.DistanceTo(pos) <= Range
        End Get
    End Property

    Public Overrides Function GetHashCode() As Integer
        Dim N As Single? = If(Me.Frequency, 0.0F) * 1000
        Dim H As Single = Me.Identifier.GetHashCode()
        N += H
        Return CInt(N)
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        Return TypeOf obj Is VOR AndAlso Me.Frequency = obj.Frequency AndAlso Me.Identifier = obj.Identifier
    End Function

    Public Property DME As DME
        Get
            If Me.DMEs.Count > 0 Then
                Return Me.DMEs(0)
            End If
            Return Nothing
        End Get
        Set(value As DME)
            Me.DMEs.Clear()
            Me.DMEs.Add(value)
        End Set
    End Property

End Class
