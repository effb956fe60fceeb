''' <summary>
''' One X-Plane AI aircraft as read by P2A_XPLink.XPLinkClient.RefreshAITraffic from the multiplayer
''' data refs. Fields, so the reader can fill them through TryParse.
''' </summary>
Public Class AIInfoXP
    ''' <summary>Index of the plane in X-Plane's multiplayer lists (0 is the user's aircraft).</summary>
    Public id As Integer
    Public Position As GeoPoint
    Public AltitudeMeters As Single
    ''' <summary>The plane_psi value as read.</summary>
    Public Code As Integer
    Public Bearing As Single
    ''' <summary>True heading in degrees.</summary>
    Public Heading As Single
    Public GroundSpeed As Single

    Public Property OnGnd As Boolean

    Public ReadOnly Property AltitudeFt As Double
        Get
            Return AltitudeMeters * 3.28084
        End Get
    End Property
End Class
