' Summarizes an ILS with its position, frequency and airport, and loads the full ILS record lazily
' from one of two databases. Equality is defined by airport, position nearness and frequency.
Imports P2A2021.P2SeatMappings
Imports System.Data.Entity



Partial Public Class ILSSum

    Public Property baseDBContext As Boolean

    Public Property Id As Integer
    Public Property Position As GeoPoint
    Public Property Frequency As Single
    Public Property Name As String
    Public Property MagVar As Single
    Public Property Airport_ICAO As String
    Public Property RunwayName As String

    Dim _ILS As ILS
    Public ReadOnly Property ILS As ILS
        Get
            ' The found record is cached. A missing match leaves Nothing, so the query runs again
            ' on the next read. Set baseDBContext before the first read, because a cached record
            ' is not reloaded when the flag changes.
            If _ILS Is Nothing Then
                If baseDBContext = True Then
                    _ILS = (From g In FlightData.DB_Base.ILSs Where g IsNot Nothing AndAlso g.Id = Id).Select(Function(L) L).FirstOrDefault
                Else
                    _ILS = (From g In FlightData.DB_Dyno.ILSs Where g IsNot Nothing AndAlso g.Id = Id).Select(Function(L) L).FirstOrDefault
                End If

            End If
            Return _ILS
        End Get
    End Property

    Public ReadOnly Property FullNameStacked As String
        Get
            Return Airport_ICAO & " " & Name
        End Get
    End Property

    Public ReadOnly Property ShortName As String
        Get
            Return Airport_ICAO & "-" & RunwayName
        End Get
    End Property

    Public Overrides Function Equals(obj As Object) As Boolean
        ' AndAlso stops at the type check, so the late-bound members of obj are read only when obj
        ' is an ILSSum.
        Return TypeOf obj Is ILSSum AndAlso Me.Airport_ICAO = obj.Airport_ICAO AndAlso Me.Position.Near(obj.Position) AndAlso
            Me.Frequency = obj.Frequency
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Only the frequency is used, since positions that are Near may differ. For example,
        ' 110.3 * 1000 gives 110300 after rounding to Integer.
        Return CInt(Me.Frequency * 1000)
    End Function

End Class
