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
        Private ReadOnly idValue As Guid = Guid.NewGuid()

        ''' <summary>A new id for each provider object, unless the provider gives its own.</summary>
        Public Overridable ReadOnly Property Id As Guid
            Get
                Return idValue
            End Get
        End Property

        ''' <summary>The class name without "Provider" (OpenStreetMapProvider: "OpenStreetMap"), unless the
        ''' provider gives its own.</summary>
        Public Overridable ReadOnly Property Name As String
            Get
                Dim n = Me.GetType().Name
                Return If(n.EndsWith("Provider"), n.Substring(0, n.Length - "Provider".Length), n)
            End Get
        End Property

        ''' <summary>The providers drawn as layers; by default the provider itself.</summary>
        Public Overridable ReadOnly Property Overlays As GMapProvider()
            Get
                Return New GMapProvider() {Me}
            End Get
        End Property

        ''' <summary>Highest zoom the provider serves; kept only as a setting.</summary>
        Public Property MaxZoom As Integer = 24

        ''' <summary>Whether fetched tiles skip the tile cache; kept only as a setting.</summary>
        Public Property DisableTileCache As Boolean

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
        Public Shared ReadOnly Property Instance As New OpenStreetMapProvider()
    End Class

    Public Class OpenCycleLandscapeMapProvider
        Inherits OpenStreetMapProviderBase
        Public Shared ReadOnly Property Instance As New OpenCycleLandscapeMapProvider()
    End Class

    Public Class BingMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Property Instance As New BingMapProvider()
    End Class

    Public Class BingSatelliteMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Property Instance As New BingSatelliteMapProvider()
    End Class

    Public Class GoogleMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Property Instance As New GoogleMapProvider()
    End Class

    Public Class GoogleSatelliteMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Property Instance As New GoogleSatelliteMapProvider()
    End Class

    Public Class GoogleTerrainMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Property Instance As New GoogleTerrainMapProvider()
    End Class

End Namespace
