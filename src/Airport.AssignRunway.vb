' Chooses a departure runway for a flight plan and copies it into the shared gATC state. IFR plans
' take the active SID's runway only when SID assignment is off or a runway is forced; otherwise
' the airport's IFR departure runway is cleared. Plans that are missing or not IFR go through VFR
' departure setup.
Imports GMap.NET.WindowsForms

Partial Public Class Airport

    Private Async Sub AssignRunway(FltPlan As FltPlan)

        Dim RunwayName As String = ""
        Dim selected As Boolean = False

        gATC.AssignedSID = Nothing

        If FltPlan IsNot Nothing AndAlso FltPlan.Type = FlightPlanType.IFR Then

            ' Exits with AssignedSID already cleared but AssignedRunway left as it was.
            If FltPlan.DepartureAirport Is Nothing Then Exit Sub

            If String.IsNullOrEmpty(RunwayName) Then
                'take the runway which should be active based on selected SID
                If FltPlan.ActiveSIDPlan IsNot Nothing Then
                    ' Any one of these three flags is enough to use the SID's runway.
                    If CBool(gATCAssignSIDs = False) OrElse CBool(gForceDepRwy = True) OrElse CBool(gForcePilotRunwaySelect = True) Then
                        RunwayName = FltPlan.ActiveSIDPlan.RunwayName
                        selected = True
                    End If
                End If
            End If

            If selected = True AndAlso Not String.IsNullOrEmpty(RunwayName) Then
                FltPlan.DepartureAirport.IFRDepartureRunway = FltPlan.DepartureAirport.GetRunway(RunwayName)
            Else
                FltPlan.DepartureAirport.SetIFRDepartureRunway(Nothing, False)
            End If
            gATC.AssignedRunway = FltPlan.DepartureAirport.IFRDepartureRunway

        Else
            'NOT IFR FltPlan.Type = ePlanTtype.IFR
            If selected = True AndAlso Not String.IsNullOrEmpty(RunwayName) Then
                SetUpVFRDepartureOperations(RunwayName, selected)
            Else
                SetUpVFRDepartureOperations("", False)
            End If
            ' Read only after VFR setup has run for this flight plan.
            gATC.AssignedRunway = ActiveDepartureRunway

        End If

    End Sub

End Class
