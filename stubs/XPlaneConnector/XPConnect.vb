' STAND-IN for the X-Plane connector used by P2A_XPLink (a TCP link to a plugin inside a running
' X-Plane, which cannot be had here): the link never connects. CXPConnect() answers False,
' Connected stays False, and sending data refs fails as on a closed link. Only the members called.

Public Enum RefReturnType
    [Integer]
    [Float]
    [Double]
    IntArray
    FloatArray
    [String]
End Enum

''' <summary>One X-Plane data ref: its name, the kind of value, and the value as text ("|" between
''' the items of an array).</summary>
Public Class DataRef
    Public Property Name As String
    Public Property Type As RefReturnType
    Public Property GroupName As String
    Public Property Value As String
End Class

Public Class DataRefsMsg
    Public Sub New()
        DataRefs = New List(Of DataRef)
    End Sub
    Public Sub New(dataRefs As List(Of DataRef))
        Me.DataRefs = If(dataRefs, New List(Of DataRef))
    End Sub
    Public Property DataRefs As List(Of DataRef)
End Class

Public Class CXPConnect
    ''' <summary>True while a link to X-Plane is open; never, here.</summary>
    Public Shared Connected As Boolean

    Private ReadOnly _address As String
    Private ReadOnly _port As Integer

    Public Sub New(address As String, port As Integer)
        _address = address
        _port = port
    End Sub

    ''' <summary>Tries to open the link; no X-Plane is reachable, so False.</summary>
    Public Function CXPConnect() As Boolean
        Connected = False
        Return False
    End Function

    Public Function CXPDoSend(request As DataRefsMsg) As DataRefsMsg
        Throw New InvalidOperationException("X-Plane link to " & _address & ":" & _port & " is not connected.")
    End Function

    Public Sub CXPDispose()
        Connected = False
    End Sub
End Class
