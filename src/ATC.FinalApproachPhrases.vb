Partial Public Class ATC

    ' Words of the approach clearances, as the controllers put them into their phrases.
    Public ReadOnly Property Phrase_ApproachTo As String = "approach to"
    Public ReadOnly Property Phrase_Runway As String = "runway"
    Public ReadOnly Property Phrase_EnteringTheFinalApproachCourseForThe As String = "entering the final approach course for the"
    Public ReadOnly Property Phrase_AtApproachNextReporting As String = "established on the final approach course"
    Public ReadOnly Property Phrase_SequenceToLand As String = "number two to land"

    ''' <summary>
    ''' Assigns the altitude of the assigned approach's first constrained waypoint not yet passed
    ''' (the altitude to hold until established). Nothing changes without an approach or constraint.
    ''' </summary>
    Public Sub AssignFinalApproachAltitude()
        If AssignedApproach Is Nothing OrElse AssignedApproach.ActiveWaypoints Is Nothing Then Return
        Dim w As FPWpt = AssignedApproach.ActiveWaypoints.FirstOrDefault(Function(p) Not p.Passed AndAlso p.FirstAltitude.HasValue AndAlso p.FirstAltitude.Value > 0)
        If w IsNot Nothing Then AssignedAltitude = w.FirstAltitude.Value
    End Sub

End Class
