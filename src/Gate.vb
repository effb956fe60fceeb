' Models an airport gate whose Name string holds both the gate's display name and its airline ICAO
' codes, as "name,CODE1|CODE2". GateName reads and rewrites the first comma segment, and
' AirlineCodes reads and rewrites the second. AssignedAirlines resolves those codes against the
' global Airlines list. AddAirline and RemoveAirlineCode keep the code list and the airline list
' in step, and write the result back into Name through the AirlineCodes setter. The coordinates
' live in a GeoPoint and are mirrored as plain doubles and as a GMap.NET point for map bindings.
Imports System.ComponentModel
Imports System.Xml.Serialization

Public Class Gate
    Implements INotifyPropertyChanged
    Sub New()

    End Sub
    ''' <summary>
    ''' A Type outside 1 to 11, for example 0 or 12, is stored as Ramp_GA, so a gate built this way
    ''' always has a Type.
    ''' </summary>
    Sub New(ByVal Gte As SerializableGate)
        Me.Id = Gte.Id
        Me.Airport_Id = Gte.Airport_Id
        If Gte.Type >= 1 AndAlso Gte.Type <= 11 Then
            Me.Type = Gte.Type
        Else
            Me.Type = ParkingAreaType.Ramp_GA
        End If
        Me.Name = Gte.Name
        Me.Position = Gte.Position
    End Sub

    Public Property Id As Integer
    Public Property Name As String
    Public Property Type As ParkingAreaType?
    Public Property Airport_Id As Integer?

    ''' <summary>
    ''' Starts as an empty GeoPoint so the coordinate setters below can write into it without a null
    ''' check.
    ''' </summary>
    Public Property Position As GeoPoint = New GeoPoint

    Public Overridable Property Airport As Airport

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private Sub NotifyPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

#Region "Not in database, but declare so they can be used in XAML data bindings"
    ''' <summary>
    ''' Example: Name "a12 gate,BAW" with Type Gate_Medium gives "A12 - Gate_Medium".
    ''' </summary>
    Public ReadOnly Property GateNameType As String
        Get
            Return GateName & " - " & System.Enum.GetName(GetType(ParkingAreaType), Me.Type)
        End Get
    End Property

    Public ReadOnly Property GateTypeStr As String
        Get
            ' Any value not listed, including Nothing, leaves the Select without a Return, so the
            ' getter yields Nothing.
            Select Case Type
                Case ParkingAreaType.Dock_GA
                    Return "Dock"
                Case ParkingAreaType.Gate_Heavy, ParkingAreaType.Gate_Medium, ParkingAreaType.Gate_Small
                    Return "Terminal"
                Case ParkingAreaType.Ramp_Cargo
                    Return "Cargo"
                Case ParkingAreaType.Ramp_GA, ParkingAreaType.Ramp_GA_Large, ParkingAreaType.Ramp_GA_Medium, ParkingAreaType.Ramp_GA_Small
                    Return "GA"
                Case ParkingAreaType.Ramp_Mil_Cargo, ParkingAreaType.Ramp_Mil_Combat
                    Return "Mil. Ramp"
            End Select
        End Get
    End Property
    <XmlIgnore>
    Public Property AircraftType As String
#End Region

    <XmlIgnore>
    Public Property GateName As String
        Get
            If String.IsNullOrEmpty(Me.Name) Then
                Return ""
            End If

            ' The display name is everything before the first comma, upper-cased with "GATE"
            ' removed, so "Gate 5,DAL" reads as "5".
            Dim nametype() As String = Me.Name.Split(",")
            If nametype.Count > 0 Then
                Return nametype(0).ToUpper.Replace("GATE", "").Trim
            End If

            Return ""
        End Get
        Set(value As String)
            ' With no Name yet, the value becomes the whole Name. Otherwise only the first segment
            ' is replaced, so "5,DAL" set to "6" becomes "6,DAL" and the codes survive. The value
            ' is stored as given, not upper-cased.
            If String.IsNullOrEmpty(Me.Name) Then
                Me.Name = value
                NotifyPropertyChanged("GateName")
            Else
                Dim gatenameairlinecode() As String = Me.Name.Split(",")
                If gatenameairlinecode.Count > 0 Then
                    gatenameairlinecode(0) = value
                    Me.Name = String.Join(",", gatenameairlinecode)
                    NotifyPropertyChanged("GateName")
                Else
                    Me.Name = value
                    NotifyPropertyChanged("GateName")
                End If
            End If
        End Set
    End Property

    Private _AssignedAirlines As List(Of Airline)
    Public ReadOnly Property AssignedAirlines As List(Of Airline)
        Get
            ' Built lazily from the global Airlines list, matching on ICAO code, in the gate's own
            ' order of codes (StoreAirlineCodes then writes Name back unchanged). An empty cached
            ' list is rebuilt on every read.
            If _AssignedAirlines Is Nothing OrElse _AssignedAirlines.Count = 0 Then
                Dim airlinecodes As List(Of String) = Me.AirlineCodes
                If airlinecodes.Count > 0 Then
                    _AssignedAirlines = (From al In Airlines Where airlinecodes.Contains(al.ICAO_Code) Order By airlinecodes.IndexOf(al.ICAO_Code) Select al).ToList
                Else
                    _AssignedAirlines = New List(Of Airline)
                End If
            End If

            Return _AssignedAirlines
        End Get
    End Property

    Sub AddAirline(ByVal AL As Airline)
        ' The list returned here is the cached code list itself, so adding to it touches the cache
        ' before the setter replaces it with a de-duplicated, upper-cased copy. Adding an airline
        ' that is already assigned duplicates it in AssignedAirlines but not in the codes.
        Dim als As List(Of String) = Me.AirlineCodes
        ' AssignedAirlines is read before the code is added. If it was empty, it is rebuilt from
        ' the old codes, so the new airline appears once rather than being picked up by the
        ' rebuild and then added again.
        Me.AssignedAirlines.Add(AL)
        als.Add(AL.ICAO_Code)
        Me.AirlineCodes = als
    End Sub

    ''' <summary>
    ''' Matching is case-sensitive and stored codes are upper-case, so Code must be upper-case to
    ''' remove anything. An absent code changes neither list, but Name is still rewritten through
    ''' the setter.
    ''' </summary>
    Sub RemoveAirlineCode(ByVal Code As String)
        Dim asns As List(Of String) = Me.AirlineCodes
        Dim res As Boolean = asns.Remove(Code)
        Me.AssignedAirlines.RemoveAll(Function(p) p.ICAO_Code = Code)
        Me.AirlineCodes = asns

    End Sub

    ''' <summary>
    ''' Rebuilds the codes from the airline objects, dropping repeated entries, so Name ends up
    ''' carrying each code once.
    ''' </summary>
    Sub StoreAirlineCodes()
        Dim acodes As New List(Of String)
        For Each al In Me.AssignedAirlines.Distinct.ToList
            acodes.Add(al.ICAO_Code)
        Next

        Me.AirlineCodes = acodes
    End Sub

    Private _AirlineCodes As List(Of String) = New List(Of String)
    <XmlIgnore>
    Public Property AirlineCodes As List(Of String)
        Get
            ' An empty cached list is re-parsed from Name on every read, and a Name without a
            ' comma yields no codes. Example: "5,dal||ual" gives DAL and UAL, with the empty piece
            ' dropped.
            If _AirlineCodes Is Nothing OrElse _AirlineCodes.Count = 0 Then
                _AirlineCodes = New List(Of String)
                If Not String.IsNullOrEmpty(Me.Name) Then
                    Dim nametype() As String = Me.Name.Split(",")
                    If nametype.Count > 1 Then
                        Dim als As List(Of String) = nametype(1).Split("|").ToList
                        als.RemoveAll(Function(p) String.IsNullOrEmpty(p))
                        als = als.Distinct.ToList
                        For Each al In als
                            _AirlineCodes.Add(al.ToUpper)
                        Next
                    End If
                End If
            End If
            Return _AirlineCodes
        End Get
        Set(value As List(Of String))
            ' Example: Name "5" with codes {"dal","ual"} becomes "5,DAL|UAL". An empty list leaves
            ' "5" as it is, and with no Name the result is ",DAL|UAL". Segments after the second
            ' are kept.
            _AirlineCodes = value.Distinct.ToList
            _AirlineCodes = _AirlineCodes.ConvertAll(Function(al) al.ToUpper)
            Dim airlinestring As String = String.Join("|", _AirlineCodes)
            If Not String.IsNullOrEmpty(Me.Name) Then
                Dim nametype As List(Of String) = Me.Name.Split(",").ToList
                If nametype.Count = 1 Then
                    If Not String.IsNullOrEmpty(airlinestring) Then
                        nametype.Add(airlinestring)
                    End If
                ElseIf nametype.Count > 1 Then
                    nametype(1) = airlinestring
                End If
                Me.Name = String.Join(",", nametype)
            Else
                Me.Name = "," & airlinestring
            End If
            ' Only "GateName" is raised. The AssignedAirlines cache is not refreshed here, so
            ' callers keep it in step themselves, as AddAirline and RemoveAirlineCode do.
            NotifyPropertyChanged("GateName")
        End Set
    End Property

    Public Property Position_Longitude As Double
        Get
            ' A missing Position or Longitude reads as 0.
            If Me.Position Is Nothing OrElse Me.Position.Longitude Is Nothing Then
                Return 0
            End If
            Return Me.Position.Longitude
        End Get
        Set(value As Double)
            ' Also updates the stored map point, though PositionLatLon rebuilds that point from
            ' Position on every read.
            Me.Position.Longitude = value
            _PositionLatLon.Lng = value
        End Set
    End Property
    Public Property Position_Latitude As Double
        Get
            If Me.Position Is Nothing OrElse Me.Position.Latitude Is Nothing Then
                Return 0
            End If

            Return Me.Position.Latitude
        End Get
        Set(value As Double)
            Me.Position.Latitude = value
            _PositionLatLon.Lat = value
        End Set
    End Property

    Private _PositionLatLon As GMap.NET.PointLatLng
    <XmlIgnore>
    Public Property PositionLatLon As GMap.NET.PointLatLng?
        Get
            If Me.Position Is Nothing Then
                Return Nothing
            End If
            ' Rebuilt from Position on each read, so the returned point never lags behind
            ' coordinates set directly on Position.
            Me._PositionLatLon = New GMap.NET.PointLatLng(Me.Position_Latitude, Me.Position_Longitude)
            Return Me._PositionLatLon
        End Get
        Set(value As GMap.NET.PointLatLng?)
            Me._PositionLatLon = value
            ' Copies the point's coordinates into Position, which is what the plain coordinate
            ' properties read back.
            Me.Position.Latitude = Me._PositionLatLon.Lat
            Me.Position.Longitude = Me._PositionLatLon.Lng
        End Set
    End Property

End Class
