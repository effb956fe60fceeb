''' <summary>
''' Dialog around ucAirwaySelect: set Action (VALIDATE_, FILE_, "LOAD" or "UNLOAD") before
''' FromWaypoint, then ShowDialog. VALIDATE_ validates the GPS plan as the dialog shows and offers
''' the airways to load from the waypoint; FILE_ also files the valid plan with ATC and offers the
''' route's airways to unload; the title tells the result. A button of the panel closes the dialog
''' (Cancel gives DialogResult.Cancel, Load/Unload give OK) after ButtonClicked has been raised with
''' it; SelectedAirway and SelectedToWaypoint hold the choice.
''' </summary>
Public Class frmAirwaySelect

    Public Event ButtonClicked(ByVal sender As Button, ByVal e As EventArgs)

    Friend Const VALIDATE_ As String = "VALIDATE"
    Friend Const FILE_ As String = "FILE"
    Private _Action As String

    Public Property Action As String
        Get
            Return _Action
        End Get
        Set(value As String)
            _Action = value
            ucAirwaySelect1.Action = If(value = VALIDATE_, "LOAD", If(value = FILE_, "UNLOAD", value))
        End Set
    End Property

    Public Property FromWaypoint As FPWpt
        Get
            Return ucAirwaySelect1.FromWaypoint
        End Get
        Set(value As FPWpt)
            ucAirwaySelect1.FromWaypoint = value
        End Set
    End Property

    Public ReadOnly Property SelectedAirway As Airway
        Get
            Return ucAirwaySelect1.SelectedAirway
        End Get
    End Property

    Public ReadOnly Property SelectedToWaypoint As NavFix
        Get
            Return ucAirwaySelect1.SelectedToWaypoint
        End Get
    End Property

    Private Sub ucAirwaySelect1_ButtonClicked(sender As Button, e As EventArgs) Handles ucAirwaySelect1.ButtonClicked
        If sender Is ucAirwaySelect1.btnCancel Then
            Me.DialogResult = DialogResult.Cancel
        Else
            Me.DialogResult = DialogResult.OK
        End If
        RaiseEvent ButtonClicked(sender, e)
        ' Setting DialogResult ends ShowDialog; a form shown modeless is hidden.
        If Not Me.Modal Then Me.Hide()
    End Sub

    Private Sub frmAirwaySelect_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        ' The panel hides itself after each button; it is shown again for the next use.
        ucAirwaySelect1.Visible = True
        ucAirwaySelect1.Label1.Text = "Select Airway"
        If gGPSFlightPlan Is Nothing OrElse Not {VALIDATE_, FILE_}.Contains(Action) Then Exit Sub
        gGPSFlightPlan.Validate(True, 0, False)
        If gGPSFlightPlan.IsValidated AndAlso Action = FILE_ Then
            ' The filed plan is ATC's plan, which Clearance Delivery reads.
            gOnATCFlightPlanChanged(gGPSFlightPlan)
            gATCFlightPlan.FileFltPlan()
            gOnGPSFlightPlanFiled(gGPSFlightPlan)
        End If
        ucAirwaySelect1.Label1.Text = If(Not gGPSFlightPlan.IsValidated, "Flight Plan Not Valid", If(Action = FILE_, "Flight Plan Filed", "Flight Plan Valid"))
    End Sub
End Class
