' Supplies GMap.NET with sectional aeronautical chart tiles through one shared instance, which the
' shared constructor creates. GetTileImage builds a tile URL from the tile position and zoom and
' downloads it with the base class's HTTP helper. For zoom 0 to 11 it moves the built URL onto a
' fixed host, and if that download throws it tries again with a directly formatted URL; other
' zooms use the built URL once. A failed download returns Nothing rather than an exception.
Imports System.Net
Imports System.IO
Imports GMap.NET.MapProviders
Imports GMap.NET
Public Class SectionalMapProvider
    Inherits OpenStreetMapProviderBase

    Public Sub New()
    End Sub

    Private Shared _instance As SectionalMapProvider
    Private _name As String = "ATC Sectional Map."
    Private overlays_() As GMap.NET.MapProviders.GMapProvider

    ''' <summary>
    ''' The arguments are the server letter, zoom, X and Y. The pattern uses only the zoom, X and Y
    ''' slots, so every server letter gives the same URL.
    ''' </summary>
    Private Shared ReadOnly UrlFormat As String = "http://charts.example/tiles/sectional_aero/{1}/10/{2}/{3}.png"

    Shared Sub New()
        _instance = New SectionalMapProvider()
    End Sub

    Public Shared ReadOnly Property Instance As SectionalMapProvider
        Get
            Return _instance
        End Get
    End Property

    Public Overrides ReadOnly Property Id As Guid
        Get
            ' Returns the same Guid on every call, so the provider's identity stays the same
            ' between runs.
            Return New Guid("4f0a6c9e-2b7d-4e31-9a58-c3d1e7b6f205")
        End Get
    End Property

    Public Overrides ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property

    Public Overrides ReadOnly Property [Overlays] As GMap.NET.MapProviders.GMapProvider()
        Get
            ' Built once on first use. The array holds only this provider, so the map draws it as
            ' one layer.
            If overlays_ Is Nothing Then
                Dim l As New List(Of GMapProvider)
                l.Add(Me)
                overlays_ = l.ToArray()
            End If
            Return overlays_
        End Get
    End Property

    Public Overrides Function GetTileImage(pos As GPoint, zoom As Integer) As PureImage

        If zoom >= 0 AndAlso zoom < 12 Then
            Dim url As String = GetTileUrl(pos, CShort(zoom), String.Empty)
            ' Keeps the text from the first "tiles" at or after index 10, which is past the scheme
            ' and host, and puts it after a fixed host.
            Dim url2 As String = "http://charts.example/" + url.Substring(url.IndexOf("tiles", 10))
            Try
                Return GetTileImageUsingHttp(url2)
            Catch ex As Exception
                Try
                    Dim manualUrl As String = getTileUrl_(pos, CShort(zoom))
                    Return GetTileImageUsingHttp(manualUrl)
                Catch ex2 As Exception
                    Return Nothing
                End Try
            End Try
        Else
            Try
                Dim url As String = GetTileUrl(pos, CShort(zoom), String.Empty)
                Return GetTileImageUsingHttp(url)
            Catch ex As Exception

            End Try
        End If

        Return Nothing
    End Function

    Private Function getTileUrl_(pos As GPoint, zoom As Short) As String
        ' GetServerNum(pos, 3) picks one of 3 indexes from the tile position to choose a letter
        ' from ServerLetters.
        Dim char_ As Char = ServerLetters(GMapProvider.GetServerNum(pos, 3))
        Return String.Format(UrlFormat, char_, zoom, pos.X, pos.Y)
    End Function


    Private Function GetTileImageFromCache(url As String, cache As String) As Byte()
        Dim request As HttpWebRequest = WebRequest.Create("http://www.webcamtaxi.com/tn/cache.php?url=" & cache)
        Dim response As HttpWebResponse = Nothing

        Try
            ' Any request failure, including a non-success status that GetResponse raises, returns
            ' Nothing.
            response = request.GetResponse()
        Catch
            Return Nothing
        End Try

        ' Only 200, 301 and 302 responses with an image content type are read; any other response
        ' returns Nothing.
        If response.StatusCode = HttpStatusCode.OK OrElse (response.StatusCode = HttpStatusCode.MovedPermanently OrElse response.StatusCode = HttpStatusCode.Found) Then
            If response.ContentType.StartsWith("image", StringComparison.OrdinalIgnoreCase) Then
                Using responseStream As Stream = response.GetResponseStream()
                    Using stream As New MemoryStream()

                        Dim buffer As Byte() = New Byte(4096) {}

                        Dim read As Integer = 1

                        ' read starts at 1 so the loop is entered. A Read that returns zero bytes
                        ' ends the loop, and the last Write then adds nothing.
                        Do While read > 0
                            read = responseStream.Read(buffer, 0, buffer.Length)
                            stream.Write(buffer, 0, read)
                        Loop

                        ' An empty body returns Nothing instead of an empty array.
                        If stream.Length > 0 Then
                            Return stream.ToArray()
                        End If
                    End Using
                End Using
            End If
        End If

        Return Nothing
    End Function

    Private Function GetTileUrl(pos As GPoint, zoom As Short, language As String) As String
        Dim char_ As Char = ServerLetters(GMapProvider.GetServerNum(pos, 3))
        Return String.Format(UrlFormatWithImage, char_, zoom, pos.X, pos.Y)
    End Function


    Private Shared ReadOnly UrlFormatWithImage As String = "http://charts.example/tiles/sectional_aero/{1}/10/{2}/{3}.png"
End Class
