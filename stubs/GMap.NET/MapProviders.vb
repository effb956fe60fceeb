' Stand-in for the GMap.NET map library (tile providers and cache settings), written from the program's own
' calls because the package registry here does not serve GMap.NET. Tiles need the network, so no provider
' here fetches anything: GetTileImage gives Nothing and the control draws a plain background instead.

Namespace GMap.NET

    ''' <summary>A tile image. The stand-in never produces one.</summary>
    Public Class PureImage
    End Class

    ''' <summary>Tile access settings, shared through Instance (the same object as Singleton(Of GMaps).Instance).</summary>
    Public Class GMaps
        Public Sub New()
        End Sub

        Public Shared ReadOnly Property Instance As GMaps
            Get
                Return Singleton(Of GMaps).Instance
            End Get
        End Property

        ''' <summary>Kept only as a setting: the stand-in reads no tiles from server or cache.</summary>
        Public Property Mode As AccessMode = AccessMode.ServerAndCache
    End Class

    ''' <summary>One shared instance of T per application domain.</summary>
    Public Class Singleton(Of T As New)
        Private Shared ReadOnly instanceValue As New T()

        Public Shared ReadOnly Property Instance As T
            Get
                Return instanceValue
            End Get
        End Property
    End Class

End Namespace

Namespace GMap.NET.MapProviders

    ''' <summary>Base of the map tile providers.</summary>
    Public MustInherit Class GMapProvider
        Public MustOverride ReadOnly Property Id As Guid
        Public MustOverride ReadOnly Property Name As String

        ''' <summary>The providers drawn as layers; by default the provider itself.</summary>
        Public Overridable ReadOnly Property Overlays As GMapProvider()
            Get
                Return New GMapProvider() {Me}
            End Get
        End Property

        ''' <summary>Highest zoom the provider serves; kept only as a setting.</summary>
        Public Property MaxZoom As Integer = 24

        ''' <summary>No tiles in the stand-in.</summary>
        Public Overridable Function GetTileImage(pos As GPoint, zoom As Integer) As PureImage
            Return Nothing
        End Function

        ''' <summary>No network in the stand-in: gives Nothing for any address.</summary>
        Protected Function GetTileImageUsingHttp(url As String) As PureImage
            Return Nothing
        End Function

        ''' <summary>Spreads tiles over max servers by their position: a number from 0 to max - 1.</summary>
        Public Shared Function GetServerNum(pos As GPoint, max As Integer) As Integer
            If max <= 0 Then Return 0
            Return CInt(Math.Abs(pos.X + pos.Y) Mod max)
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>Base of the OpenStreetMap-style providers.</summary>
    Public MustInherit Class OpenStreetMapProviderBase
        Inherits GMapProvider

        ''' <summary>Server letters, picked with GetServerNum.</summary>
        Protected ReadOnly ServerLetters As String = "abc"
    End Class

    Public Class OpenStreetMapProvider
        Inherits OpenStreetMapProviderBase
        Private ReadOnly idValue As Guid = Guid.NewGuid()
        Public Shared ReadOnly Property Instance As New OpenStreetMapProvider()
        Public Overrides ReadOnly Property Id As Guid
            Get
                Return idValue
            End Get
        End Property
        Public Overrides ReadOnly Property Name As String
            Get
                Return "OpenStreetMap"
            End Get
        End Property
    End Class

    Public Class OpenCycleLandscapeMapProvider
        Inherits OpenStreetMapProviderBase
        Private ReadOnly idValue As Guid = Guid.NewGuid()
        Public Shared ReadOnly Property Instance As New OpenCycleLandscapeMapProvider()
        Public Overrides ReadOnly Property Id As Guid
            Get
                Return idValue
            End Get
        End Property
        Public Overrides ReadOnly Property Name As String
            Get
                Return "OpenCycleLandscapeMap"
            End Get
        End Property
    End Class

    Public Class BingMapProvider
        Inherits GMapProvider
        Private ReadOnly idValue As Guid = Guid.NewGuid()
        Public Shared ReadOnly Property Instance As New BingMapProvider()
        Public Overrides ReadOnly Property Id As Guid
            Get
                Return idValue
            End Get
        End Property
        Public Overrides ReadOnly Property Name As String
            Get
                Return "BingMap"
            End Get
        End Property
    End Class

    Public Class BingSatelliteMapProvider
        Inherits GMapProvider
        Private ReadOnly idValue As Guid = Guid.NewGuid()
        Public Shared ReadOnly Property Instance As New BingSatelliteMapProvider()
        Public Overrides ReadOnly Property Id As Guid
            Get
                Return idValue
            End Get
        End Property
        Public Overrides ReadOnly Property Name As String
            Get
                Return "BingSatelliteMap"
            End Get
        End Property
    End Class

    Public Class GoogleMapProvider
        Inherits GMapProvider
        Private ReadOnly idValue As Guid = Guid.NewGuid()
        Public Shared ReadOnly Property Instance As New GoogleMapProvider()
        Public Overrides ReadOnly Property Id As Guid
            Get
                Return idValue
            End Get
        End Property
        Public Overrides ReadOnly Property Name As String
            Get
                Return "GoogleMap"
            End Get
        End Property
    End Class

    Public Class GoogleSatelliteMapProvider
        Inherits GMapProvider
        Private ReadOnly idValue As Guid = Guid.NewGuid()
        Public Shared ReadOnly Property Instance As New GoogleSatelliteMapProvider()
        Public Overrides ReadOnly Property Id As Guid
            Get
                Return idValue
            End Get
        End Property
        Public Overrides ReadOnly Property Name As String
            Get
                Return "GoogleSatelliteMap"
            End Get
        End Property
    End Class

    Public Class GoogleTerrainMapProvider
        Inherits GMapProvider
        Private ReadOnly idValue As Guid = Guid.NewGuid()
        Public Shared ReadOnly Property Instance As New GoogleTerrainMapProvider()
        Public Overrides ReadOnly Property Id As Guid
            Get
                Return idValue
            End Get
        End Property
        Public Overrides ReadOnly Property Name As String
            Get
                Return "GoogleTerrainMap"
            End Get
        End Property
    End Class

End Namespace
