Imports System.Xml.Serialization

''' <summary>
''' More of the approach plan: how far its first fix lies from where the flight plan leaves off.
''' </summary>
Partial Public Class ApproachPlan

    ''' <summary>
    ''' NM from the flight plan's last waypoint before the approach (its last route point that is
    ''' neither an approach fix nor the destination airport) to the approach's first fix; with no
    ''' such waypoint, from the aircraft. 0 when the approach has no positioned first fix.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property Distance(Plan As FltPlan) As Single
        Get
            If ActiveWaypoints Is Nothing OrElse ActiveWaypoints.Count = 0 Then Return 0
            Dim first As FPWpt = ActiveWaypoints(0)
            If first.Position Is Nothing OrElse first.Position.IsEmpty Then Return 0

            Dim from As FPWpt = Nothing
            If Plan IsNot Nothing AndAlso Plan.Route IsNot Nothing Then
                from = Plan.Route.LastOrDefault(Function(w) w.OwnerType <> FPWptOwnerType.APPR AndAlso
                                                    w.OwnerType <> FPWptOwnerType.DestinationAirport AndAlso
                                                    Not ActiveWaypoints.Contains(w) AndAlso
                                                    w.Position IsNot Nothing AndAlso Not w.Position.IsEmpty)
            End If
            If from IsNot Nothing Then Return from.Position(first.Position)

            If gAcft Is Nothing OrElse gAcft.Position Is Nothing OrElse gAcft.Position.IsEmpty Then Return 0
            Return gAcft.DistanceTo(first.Position)
        End Get
    End Property

End Class
