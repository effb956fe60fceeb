''' <summary>
''' AI traffic: the runway distance the runway traffic lists sort by.
''' </summary>
Partial Public Class simAIAcft

    ''' <summary>
    ''' NM from the threshold of the runway the aircraft is on: the user's assigned runway when it
    ''' is on that, else the first runway of its nearest airport it is on. Off every runway it is
    ''' its distance from the user aircraft.
    ''' </summary>
    Public ReadOnly Property RunwayDistance As Single
        Get
            Dim rwy As Runway = Nothing
            If gATC IsNot Nothing AndAlso OnRunway(gATC.AssignedRunway) Then rwy = gATC.AssignedRunway
            If rwy Is Nothing Then
                Dim apt As Airport = NearestAirport
                If apt IsNot Nothing AndAlso apt.Runways IsNot Nothing Then rwy = apt.Runways.FirstOrDefault(Function(r) OnRunway(r))
            End If
            If rwy Is Nothing Then Return Distance
            Return DistanceFromRwy(rwy)
        End Get
    End Property

End Class
