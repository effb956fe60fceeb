''' <summary>
''' The path the aircraft means to fly: the points of the GPS flight plan's route, and which of
''' them is next. Without a plan it is the aircraft's own position.
''' </summary>
Public Class PreferredFlightPath

    ''' <summary>
    ''' The route's positions in order (never empty: the aircraft position, or an empty point,
    ''' when there is no plan).
    ''' </summary>
    Public ReadOnly Property GeoPoints As List(Of GeoPoint)
        Get
            Dim pts As New List(Of GeoPoint)
            If gGPSFlightPlan IsNot Nothing AndAlso gGPSFlightPlan.Route IsNot Nothing Then
                pts.AddRange(gGPSFlightPlan.Route.Where(Function(w) w.Position IsNot Nothing AndAlso Not w.Position.IsEmpty).Select(Function(w) w.Position))
            End If
            If pts.Count = 0 Then
                If gAcft IsNot Nothing AndAlso gAcft.Position IsNot Nothing Then pts.Add(gAcft.Position) Else pts.Add(New GeoPoint)
            End If
            Return pts
        End Get
    End Property

    ''' <summary>
    ''' Index in GeoPoints of the next waypoint of the GPS plan (0 when unknown).
    ''' </summary>
    Public ReadOnly Property SequenceNumber As Integer
        Get
            If gGPSFlightPlan Is Nothing OrElse gGPS Is Nothing OrElse gGPS.NextWaypoint Is Nothing Then Return 0
            Dim withPos = gGPSFlightPlan.Route.Where(Function(w) w.Position IsNot Nothing AndAlso Not w.Position.IsEmpty).ToList
            Dim i = withPos.IndexOf(gGPS.NextWaypoint)
            Return Math.Max(0, i)
        End Get
    End Property

End Class
