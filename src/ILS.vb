''' <summary>
''' Models a localizer-based approach aid whose position is held in a GeoPoint created by the
''' constructor, along with glide slope and DME collections that start empty. Flat latitude and
''' longitude properties read through to that GeoPoint, fall back to 0 when a coordinate is missing,
''' and raise PropertyChanged when set. Distance checks go through the default DistanceTo property,
''' which skips Geo.GetDistanceNM and returns Single.MaxValue whenever either point lacks a
''' coordinate. Single-item Glideslope and DME properties wrap the first element of their
''' collections, and the name properties build display text from the airport code, glide slope
''' presence and runway.
''' </summary>
Public Class ILS
    Public Sub New()
        Me.Position = New GeoPoint
        Me.GlideSlopes = New HashSet(Of GlideSlope)
        Me.DMEs = New HashSet(Of DME)
    End Sub

    Public Property Id As Integer
    Public Property Name As String
    Public Property Frequency As Single?
    Public Property Range As Single?
    Public Property Bearing As Single?
    Public Property Elevation As Single?
    Public Property Identifier As String
    Public Property LocalizerOnly As Boolean?
    Public Property MagVar As Single?
    Public Property Backcourse As Boolean?
    Public Property Width As Single?
    Public Property UserModified As Boolean?
    Public Property Runway_Id As Integer?
    Public Property CountryCode As String
    Public Property Airport_ICAO As String

    Public Property Position As GeoPoint

    Public Overridable Property Runway As Runway
    Public Overridable Property GlideSlopes As ICollection(Of GlideSlope)
    Public Overridable Property DMEs As ICollection(Of DME)

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)

    Public Property Position_Longitude As Double
        Get
            ' Reports 0 when the GeoPoint or its longitude is missing, so a missing value reads
            ' the same as a real longitude of 0 degrees.
            If Me.Position Is Nothing OrElse Me.Position.Longitude Is Nothing Then
                Return 0
            End If
            Return Me.Position.Longitude.Value
        End Get
        Set
            ' Writes into the existing GeoPoint instead of replacing it, then notifies listeners
            ' under this property's name.
            Me.Position.Longitude = Value
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(NameOf(Position_Longitude)))
        End Set
    End Property

    Public Property Position_Latitude As Double
        Get
            If Me.Position Is Nothing OrElse Me.Position.Latitude Is Nothing Then
                Return 0
            End If
            Return Me.Position.Latitude.Value
        End Get
        Set
            Me.Position.Latitude = Value
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(NameOf(Position_Latitude)))
        End Set
    End Property

    Default Public ReadOnly Property DistanceTo(Pos As GeoPoint) As Single
        Get
            ' Any missing coordinate on either side short-circuits to Single.MaxValue, so
            ' WithinRange with a range of 10 compares MaxValue <= 10 and returns False.
            If Me.Position Is Nothing OrElse Me.Position.Latitude Is Nothing OrElse Me.Position.Longitude Is Nothing OrElse Pos Is Nothing OrElse Pos.Latitude Is Nothing OrElse Pos.Longitude Is Nothing Then Return Single.MaxValue
            Return Geo.GetDistanceNM(Me.Position, Pos)
        End Get
    End Property
    Public ReadOnly Property WithinRange(pos As GeoPoint, Range As Single) As Boolean
        Get
            Return Me.DistanceTo(pos) <= Range
        End Get
    End Property


    'Der Glideslope wird immer als einzelnes Element benötigt
    Public Property Glideslope As GlideSlope
        Get
            If Me.GlideSlopes.Count > 0 Then
                Return Me.GlideSlopes(0)
            End If
            Return Nothing
        End Get
        Set
            ' Clearing before adding leaves exactly one element, so the getter's first-element
            ' read returns whatever was last assigned, including Nothing.
            Me.GlideSlopes.Clear()
            Me.GlideSlopes.Add(Value)
        End Set
    End Property

    Public ReadOnly Property FullNameStacked As String
        Get
            Return Airport_ICAO & vbCrLf & Name
        End Get
    End Property
    Public ReadOnly Property FullName As String
        Get
            Return Airport_ICAO & " " & Name
        End Get
    End Property
    Public ReadOnly Property TypeName As String
        Get
            ' Only the presence of a glide slope separates ILS from LOC here; the LocalizerOnly
            ' flag is not consulted.
            If Glideslope Is Nothing Then Return "LOC"
            Return "ILS"
        End Get
    End Property
    Public ReadOnly Property ShortName As String
        Get
            ' Type and runway name are joined without a space, so ABCD with runway 09 gives ABCD
            ' ILS09, and a missing runway gives ABCD ILS.
            Return Airport_ICAO & " " & TypeName & Runway?.Name
        End Get
    End Property

    Public ReadOnly Property DistanceNM(FrmPos As GeoPoint)
        Get
            Return Me.Position.DistanceTo(FrmPos)
        End Get
    End Property
    Public ReadOnly Property DistanceFrom(Pos As GeoPoint)
        Get
            Return Pos.DistanceTo(Me.Position)
        End Get
    End Property

    'Dem Abweichen vom Konzept zum Trotz wurde das hier mal eingeführt...
    Public Property DME As DME
        Get
            If Me.DMEs.Count > 0 Then
                Return Me.DMEs(0)
            End If
            Return Nothing
        End Get
        Set
            ' Same replace-with-one pattern as Glideslope, so afterwards the DMEs collection holds
            ' only the assigned value.
            Me.DMEs.Clear()
            Me.DMEs.Add(Value)
        End Set
    End Property
End Class
