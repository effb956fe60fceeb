' Models one navigation-aid record: nullable measurements, a GeoPoint position and derived members
' for display and distance checks. The coordinate wrappers expose Position as plain Doubles,
' RangeNM rescales Range, and SpokenName builds a cleaned, title-cased name once and caches it for
' FullName and FullNameStacked. DistanceTo rejects missing coordinates before measuring, and
' WithinRange builds on it.
Option Strict Off
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity
Imports System.Xml.Serialization
Imports GMap.NET
Imports System.Linq

Partial Public Class NDB

    Public Property Id As Integer
    Public Property Name As String
    Public Property MagVar As Single?
    Public Property Identifier As String
    Public Property Elevation As Single?
    Public Property Range As Single?
    Public Property Frequency As Single?
    Public Property Airport_ICAO As String
    Public Property UserModified As Boolean?
    Public Property CountryCode As String

    ''' <summary>
    ''' Starts as a new GeoPoint so the coordinate setters have an object to write into; if Position
    ''' is replaced by Nothing the getters report 0.
    ''' </summary>
    Public Property Position As New GeoPoint

    ''' <summary>
    ''' Excluded from XML serialization, so it is neither written out nor read back with the record.
    ''' </summary>
    <XmlIgnore()>
    Public Property RoutingScore As Double

    Public Property Position_Longitude() As Double
        Get
            ' A missing Position or longitude reads as 0 rather than throwing, so callers cannot
            ' tell an absent coordinate from a real zero.
            If Position Is Nothing OrElse Not Position.Longitude.HasValue Then
                Return 0
            Else
                Return Position.Longitude.Value
            End If
        End Get
        Set(ByVal value As Double)
            Position.Longitude = CSng(value)
        End Set
    End Property

    Public Property Position_Latitude() As Double
        Get
            If Position Is Nothing OrElse Not Position.Latitude.HasValue Then
                Return 0
            Else
                Return Position.Latitude.Value
            End If
        End Get
        Set(ByVal value As Double)
            Position.Latitude = CSng(value)
        End Set
    End Property

    <XmlIgnoreAttribute()>
    Public Property RangeNM() As Integer
        Get
            ' Range is treated as metres: 18520 gives 10, and CInt rounds halves to even, so 2778
            ' (1.5) gives 2.
            Return CInt(Range / 1852)
        End Get
        Set(ByVal value As Integer)
            ' Stores the whole-mile value back as metres, so 3 becomes 5556; fractional miles
            ' cannot be set this way.
            Range = CSng(value * 1852)
        End Set
    End Property

    ''' <summary>
    ''' vbCrLf splits the label over two lines, so Identifier ABC with spoken name San Juan gives
    ''' "ABC-" and then "San Juan" on the next line.
    ''' </summary>
    Public ReadOnly Property FullNameStacked As String
        Get
            Return Identifier & "-" & vbCrLf & SpokenName
        End Get
    End Property
    Public ReadOnly Property FullName As String
        Get
            Return Identifier & "-" & SpokenName
        End Get
    End Property
    Public ReadOnly Property ShortName As String
        Get
            Return Identifier
        End Get
    End Property

    Private _fixedName As String

    Public ReadOnly Property SpokenName As String
        Get
            ' Computed on first read and cached in _fixedName; an empty result looks the same as
            ' not-yet-computed, so a blank name is recomputed on every read.
            If String.IsNullOrEmpty(_fixedName) Then
                Try
                    If Not String.IsNullOrWhiteSpace(Name) Then
                        Dim NameChars() As Char = (Name.Replace("-", " ").Replace("/", " ").ToCharArray)
                        ' The A to z test compares character codes, so digits, accented letters
                        ' and most punctuation drop out while ASCII letters remain.
                        Dim validChars = (From ch In NameChars
                                          Where (ch >= "A"c AndAlso ch <= "z"c) OrElse ch = " "c)
                        Dim newSB As New System.Text.StringBuilder
                        Dim appendedSB = newSB.Append(validChars.ToArray)
                        Dim fixedName As String = newSB.ToString.ToLower
                        ' A name with no kept characters, such as "123", gives no words, so
                        ' words(0) below throws and the Catch leaves an empty name.
                        Dim words() As String = fixedName.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)
                        ' Only letters and spaces are kept and words are lowercased first, so
                        ' "SAN JUAN" becomes "San Juan" and a lone "PX1" becomes "px". Distinct
                        ' drops repeated words, so "NORTH NORTH" becomes "North".
                        If words.Count > 1 OrElse words(0).Length > 3 Then
                            'IF more than one word, OR if the only word is longer than 3 characters (to exclude codes such as PX1 or MX1), then capitalize
                            fixedName = String.Join(" ", (From word In words Select (Char.ToUpper(word(0)) & word.Substring(1).ToLower)).Distinct.ToList)
                        Else
                            'Otherwise, just leave it as-is
                            fixedName = words(0)
                        End If
                        _fixedName = modP2ADataGlobal.FixName(fixedName)
                    Else
                        _fixedName = ""
                    End If
                Catch ex As Exception
                    ' Failures are only traced; the property still returns empty, and because
                    ' empty is not cached the work and the trace repeat on the next read.
                    Trace.WriteLine("Error fixing NavAid Name")
                    Trace.WriteLine(ex.ToString)
                    _fixedName = ""
                End Try
            End If
            Return _fixedName
        End Get
    End Property
    ''' <summary>
    ''' With Option Strict Off and no As clause this default property returns Object; it hands
    ''' FrmPos to the default member of Position.
    ''' </summary>
    Default Public ReadOnly Property DistanceNM(ByVal FrmPos As GeoPoint)
        Get
            Return Me.Position(FrmPos)
        End Get
    End Property

    Public ReadOnly Property DistanceTo(ByVal Pos As GeoPoint) As Single
        Get
            ' A missing coordinate on either point yields Single.MaxValue, so such entries sort
            ' last by distance and fail any smaller range limit.
            If Position Is Nothing OrElse Not Position.Latitude.HasValue OrElse Not Position.Longitude.HasValue OrElse
               Pos Is Nothing OrElse Not Pos.Latitude.HasValue OrElse Not Pos.Longitude.HasValue Then
                Return Single.MaxValue
            Else
                Return CSng(Geo.GetDistanceNM(Position, Pos))
            End If
        End Get
    End Property

    ''' <summary>
    ''' The Range parameter shadows the Range property; the limit is compared with DistanceTo, so it
    ''' uses that property's units.
    ''' </summary>
    Public ReadOnly Property WithinRange(ByVal pos As GeoPoint, ByVal Range As Single) As Boolean
        Get
            Return DistanceTo(pos) <= Range
        End Get
    End Property
End Class
