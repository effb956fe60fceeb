''' <summary>
''' More of the controllers' approach code: finding an airport's published final approach by runway
''' and kind.
''' </summary>
Partial Public Class Controller

    ''' <summary>
    ''' The airport's first final approach of the given kind (an ApproachType name such as "ILS",
    ''' "LDA" or "LocalizerOnly") to the named runway; Nothing when there is none or the kind is not
    ''' an ApproachType name.
    ''' </summary>
    Private Function GetAirportFinalApproach(Apt As Airport, RwyName As String, ApprTypeName As String) As FINALApproach
        If Apt Is Nothing OrElse Apt.FINALApproaches Is Nothing OrElse String.IsNullOrEmpty(RwyName) Then Return Nothing
        Dim t As ApproachType
        If Not [Enum].TryParse(ApprTypeName, True, t) Then Return Nothing
        Return Apt.FINALApproaches.FirstOrDefault(Function(fa) fa.Type = t AndAlso fa.RunwayName = RwyName)
    End Function

    ''' <summary>
    ''' Starts the vectors of the vectored approach just set up: the aircraft is given the heading
    ''' (wind-corrected, in 5 degree steps) to the approach's first waypoint and, unless Brief, told
    ''' what the vectors are for. The same words go to the reply and the expected readback.
    ''' </summary>
    Private Sub SetupVectorsApproach(ByRef tRtn As String, ByRef SugRes As String, Brief As Boolean)
        Dim appr As ApproachPlan = gATC.AssignedApproach
        If appr Is Nothing OrElse appr.ActiveWaypoints Is Nothing OrElse appr.ActiveWaypoints.Count = 0 OrElse gAcft Is Nothing Then Exit Sub

        Dim first As FPWpt = appr.ActiveWaypoints(0)
        Dim phrase As String = ""
        If first.Position IsNot Nothing AndAlso Not first.Position.IsEmpty Then
            gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(CInt(gAcft.Position.BearingToMag(first.Position, first.MagVar))))
            LastNewAssignedHeading = gATC.NewAssignedHeading
            LastCommandedHeading = gATC.NewAssignedHeading
            gATC.AssignedHeading = gATC.NewAssignedHeading
            phrase = ", fly heading " & modP2AGlobals.GenerateHeadingPhonetic(gATC.AssignedHeading)
        End If
        If Not Brief Then
            phrase &= ", vectors for the " & appr.SpokenName
            If appr.Runway IsNot Nothing Then phrase &= " runway " & appr.Runway.SpokenName
            phrase &= " approach"
        End If
        tRtn &= phrase
        SugRes &= phrase
    End Sub

End Class
