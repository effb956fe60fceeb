' Tile provider built on the OpenStreetMap base that fetches tiles from URLs made by filling a
' format with a server letter, zoom, x and y. The shared constructor sets the format before it
' creates the single shared instance returned by Instance. For zooms 4 through 11, GetTileImage
' first tries a second host that reuses the tile path. It falls back to the formatted URL only
' when that attempt throws. Other zooms use the formatted URL directly.
Imports System.IO
Imports System.Net

Imports GMap.NET
Imports GMap.NET.MapProviders

Public Class GMapSectionalMapProvider
    Inherits OpenStreetMapProviderBase
    Private Shared instanceValue As GMapSectionalMapProvider

    Private Shared token As String
    Private providerName As String
    Private Shared ReadOnly urlFormat As String

    Public Sub New()
        providerName = "GMapSectionalMapProvider"
    End Sub

    Shared Sub New()
        urlFormat = "http://{0}.tile.viaggiatreno.it/maps/TWEB4-073-RLR-IT/0-14-0/7-3/gds/{1}/{2}/{3}"
        instanceValue = New GMapSectionalMapProvider()
    End Sub

    Public Shared ReadOnly Property Instance As GMapSectionalMapProvider
        Get
            Return instanceValue
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the request throws, the status is not 200, 301 or 302, the content type
    ''' does not start with contentType, or the body is empty; otherwise it returns the whole body.
    ''' </summary>
    Private Function DownloadBytes(url As String, contentType As String) As Byte()
        Dim request As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)

        Dim response As HttpWebResponse
        Try
            response = DirectCast(request.GetResponse(), HttpWebResponse)
        Catch ex As Exception
            Return Nothing
        End Try

        Using response
        If response.StatusCode = HttpStatusCode.OK OrElse response.StatusCode = HttpStatusCode.MovedPermanently OrElse response.StatusCode = HttpStatusCode.Found Then
            If response.ContentType.StartsWith(contentType, StringComparison.OrdinalIgnoreCase) Then
                Using responseStream As Stream = response.GetResponseStream()
                    Using memory As New MemoryStream()
                        ' VB gives the upper bound, so this buffer holds 4097 bytes; the loop
                        ' copies until Read returns 0.
                        Dim buffer As Byte() = New Byte(4096) {}
                        Dim bytesRead As Integer = 1
                        While bytesRead > 0
                            bytesRead = responseStream.Read(buffer, 0, buffer.Length)
                            memory.Write(buffer, 0, bytesRead)
                        End While

                        If memory.Length > 0 Then
                            Return memory.ToArray()
                        End If
                    End Using
                End Using
            End If
        End If
        End Using
        Return Nothing
    End Function

    Private Function MakeTileImageUrl(pos As GPoint, zoom As Short, language As String) As String
        ' The server index is derived from the tile position, with three servers to choose from.
        Dim server As Char = ServerLetters(GMapProvider.GetServerNum(pos, 3))
        Return String.Format(urlFormat, server, zoom, pos.X, pos.Y)
    End Function

    Public Overrides ReadOnly Property Id() As Guid
        Get
            Return New Guid("11E8FF7A-030B-09B7-A149-C447ED4B2802")
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return providerName
        End Get
    End Property

    Private overlayProviders As GMapProvider()
    ''' <summary>
    ''' Built once on first access as a one-element array holding this provider, so the map draws it
    ''' as its only layer.
    ''' </summary>
    Public Overrides ReadOnly Property Overlays() As GMapProvider()
        Get
            If overlayProviders Is Nothing Then
                Dim providers As List(Of GMapProvider) = New List(Of GMapProvider)()
                providers.Add(Me)
                overlayProviders = providers.ToArray()
            End If

            Return overlayProviders
        End Get
    End Property


    Public Overrides Function GetTileImage(pos As GPoint, zoom As Integer) As PureImage
        Dim tile As PureImage = Nothing
        If (zoom > 3) Then
            If (zoom < 12) Then
                Dim tileUrl As String = MakeTileImageUrl(pos, CShort(zoom), String.Empty)
                ' Keeps only what follows the gds segment, the zoom/x/y part; for example zoom 7,
                ' x 65, y 45 gives the path 7/65/45 on the second host.
                Dim folderUrl As String = "http://tiles.example/sectional/" & tileUrl.Substring(tileUrl.IndexOf("/gds/") + 5)
                Try
                    tile = GetTileImageUsingHttp(folderUrl)
                Catch ex As Exception
                    ' Only an exception triggers this retry; a first attempt that returns Nothing
                    ' is passed back as it is.
                    tileUrl = MakeTileImageUrl(pos, CShort(zoom), String.Empty)
                    tile = GetTileImageUsingHttp(tileUrl)
                End Try
                Return tile
            End If
        End If

        ' Exceptions here are swallowed, so the method returns Nothing instead of throwing.
        Try
            Dim url As String = MakeTileImageUrl(pos, CShort(zoom), String.Empty)
            tile = GetTileImageUsingHttp(url)
        Catch ex As Exception

        End Try
        Return tile
    End Function


End Class
