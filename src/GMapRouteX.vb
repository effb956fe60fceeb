' Route that joins exactly two points and renders itself as one straight 2-pixel line in the
' stroke colour, ignoring any drawing exception.
Imports System.Drawing.Drawing2D

Imports GMap.NET
Public Class GMapRouteX
    Inherits GMap.NET.WindowsForms.GMapRoute

    Public Sub New(FmPt As GMap.NET.PointLatLng, ToPt As GMap.NET.PointLatLng, Name As String)
        MyBase.New({FmPt, ToPt}, Name)

    End Sub

    Public Overrides Sub OnRender(g As System.Drawing.Graphics)
        ' Render simple line
        Try

            ' Only the first two local points are read; with fewer, the index throws and nothing
            ' is drawn.
            Dim startPoint As New Point(Me.LocalPoints(0).X, Me.LocalPoints(0).Y)
            Dim endPoint As New Point(Me.LocalPoints(1).X, Me.LocalPoints(1).Y)

            Dim linePen As New Pen(Me.Stroke.Color) With {
                .Width = 2
            }
            g.DrawLine(linePen, startPoint, endPoint)
            linePen.Dispose()
        Catch ex As Exception

        End Try
    End Sub
End Class
