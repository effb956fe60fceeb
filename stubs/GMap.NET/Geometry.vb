' Stand-in for the GMap.NET map library (geometry value types), written from the program's own calls because
' the package registry here does not serve GMap.NET. Holds only the members the program uses.
' PointLatLng is a Structure with settable Lat/Lng (the program stores it in entities and in Nullable fields);
' IsEmpty means Lat = 0 and Lng = 0. RectLatLng keeps Lat as the top edge and Lng as the left edge.

Namespace GMap.NET

    ''' <summary>A geographic point in decimal degrees.</summary>
    Public Structure PointLatLng
        Private latValue As Double
        Private lngValue As Double

        Public Sub New(lat As Double, lng As Double)
            latValue = lat
            lngValue = lng
        End Sub

        Public Property Lat As Double
            Get
                Return latValue
            End Get
            Set(value As Double)
                latValue = value
            End Set
        End Property

        Public Property Lng As Double
            Get
                Return lngValue
            End Get
            Set(value As Double)
                lngValue = value
            End Set
        End Property

        ''' <summary>True at latitude 0, longitude 0 (also the default value).</summary>
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return latValue = 0 AndAlso lngValue = 0
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "{{Lat={0}, Lng={1}}}", latValue, lngValue)
        End Function
    End Structure

    ''' <summary>A latitude/longitude rectangle: Lat is the top (north) edge, Lng the left (west) edge.</summary>
    Public Structure RectLatLng
        Private latValue As Double
        Private lngValue As Double
        Private widthLngValue As Double
        Private heightLatValue As Double

        Public Sub New(lat As Double, lng As Double, widthLng As Double, heightLat As Double)
            latValue = lat
            lngValue = lng
            widthLngValue = widthLng
            heightLatValue = heightLat
        End Sub

        Public Property Lat As Double
            Get
                Return latValue
            End Get
            Set(value As Double)
                latValue = value
            End Set
        End Property

        Public Property Lng As Double
            Get
                Return lngValue
            End Get
            Set(value As Double)
                lngValue = value
            End Set
        End Property

        Public Property WidthLng As Double
            Get
                Return widthLngValue
            End Get
            Set(value As Double)
                widthLngValue = value
            End Set
        End Property

        Public Property HeightLat As Double
            Get
                Return heightLatValue
            End Get
            Set(value As Double)
                heightLatValue = value
            End Set
        End Property

        Public ReadOnly Property Left As Double
            Get
                Return lngValue
            End Get
        End Property

        Public ReadOnly Property Top As Double
            Get
                Return latValue
            End Get
        End Property

        Public ReadOnly Property Right As Double
            Get
                Return lngValue + widthLngValue
            End Get
        End Property

        ''' <summary>The south edge: Lat - HeightLat.</summary>
        Public ReadOnly Property Bottom As Double
            Get
                Return latValue - heightLatValue
            End Get
        End Property

        Public ReadOnly Property LocationMiddle As PointLatLng
            Get
                Return New PointLatLng(latValue - heightLatValue / 2, lngValue + widthLngValue / 2)
            End Get
        End Property

        ''' <summary>True when rect lies wholly inside this rectangle.</summary>
        Public Function Contains(rect As RectLatLng) As Boolean
            Return rect.Left >= Left AndAlso rect.Right <= Right AndAlso rect.Top <= Top AndAlso rect.Bottom >= Bottom
        End Function

        ''' <summary>Grows every side: north and south by lat degrees, east and west by lng degrees.</summary>
        Public Sub Inflate(lat As Double, lng As Double)
            lngValue -= lng
            latValue += lat
            widthLngValue += 2 * lng
            heightLatValue += 2 * lat
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "{{Lat={0}, Lng={1}, WidthLng={2}, HeightLat={3}}}", latValue, lngValue, widthLngValue, heightLatValue)
        End Function
    End Structure

    ''' <summary>A point in pixels (control-local or tile coordinates).</summary>
    Public Structure GPoint
        Private xValue As Long
        Private yValue As Long

        Public Sub New(x As Long, y As Long)
            xValue = x
            yValue = y
        End Sub

        Public Property X As Long
            Get
                Return xValue
            End Get
            Set(value As Long)
                xValue = value
            End Set
        End Property

        Public Property Y As Long
            Get
                Return yValue
            End Get
            Set(value As Long)
                yValue = value
            End Set
        End Property

        Public Shared Narrowing Operator CType(p As GPoint) As GSize
            Return New GSize(p.X, p.Y)
        End Operator

        Public Shared Operator -(p As GPoint, s As GSize) As GPoint
            Return New GPoint(p.X - s.Width, p.Y - s.Height)
        End Operator

        Public Overrides Function ToString() As String
            Return String.Format("{{X={0}, Y={1}}}", xValue, yValue)
        End Function
    End Structure

    ''' <summary>A size in pixels.</summary>
    Public Structure GSize
        Private widthValue As Long
        Private heightValue As Long

        Public Sub New(width As Long, height As Long)
            widthValue = width
            heightValue = height
        End Sub

        Public Property Width As Long
            Get
                Return widthValue
            End Get
            Set(value As Long)
                widthValue = value
            End Set
        End Property

        Public Property Height As Long
            Get
                Return heightValue
            End Get
            Set(value As Long)
                heightValue = value
            End Set
        End Property
    End Structure

    Public Enum MouseWheelZoomType
        MousePositionAndCenter
        ViewCenter
    End Enum

    Public Enum AccessMode
        ServerOnly
        ServerAndCache
    End Enum

End Namespace
