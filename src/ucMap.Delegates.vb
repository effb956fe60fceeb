' Declares delegate signatures nested in the map user control: one public handler that receives an
' info object, and two private callbacks.
#Region "Imports"

Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.ToolTips
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET.ObjectModel
Imports System.Math
#End Region

Partial Public Class ucMap
    Inherits UserControl

#Region "Delegates"

    ''' <summary>
    ''' The parameter is typed Object, so handlers must cast it themselves.
    ''' </summary>
    Public Delegate Sub InfoObjectChangedEventHandler(InfoObj As Object)

    Private Delegate Sub SetPositionCallback(NewPos As GeoPoint)

    Private Delegate Sub UpdateCallback()

#End Region

End Class
