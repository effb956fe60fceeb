' A waypoint control that makes itself the source of its own binding source on load, so bound
' child controls show its properties.
Imports System.ComponentModel

Public Class ucWpt

    <Bindable(True)>
    Public Property Identifier As String

    <Bindable(True)>
    Public Property Track As Integer

    <Bindable(True)>
    Public ReadOnly Property TrackString As String
        Get
            ' Both formatted properties pad Track to three digits, so 45 gives "045", then add
            ' Chr(176).
            Return Track.ToString.PadLeft(3, "0"c) & Chr(176)
        End Get
    End Property

    <Bindable(True)>
    Public Property TrackDistance As Single

    <Bindable(True)>
    Public ReadOnly Property FormattedTrack As String
        Get
            Return Format(Track, "000") & Chr(176)
        End Get
    End Property

    Private Sub ucWpt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        bsWpt.DataSource = Me
    End Sub

    Public Property AltitudeConstraintString As String
End Class
