' Groups a name, a GeoPoint position and an integer minimum altitude.
Imports System

Public Class PatternGeoPoint
    Public Property Name As String
    Public Property GeoPt As GeoPoint
    ''' <summary>
    ''' Reads as 0 until assigned.
    ''' </summary>
    Public Property MinAltitude As Integer
    End Class
