''' <summary>
''' Dialog around ucAirwaySelect: set Action ("LOAD"/"UNLOAD" or the caller's action) before
''' FromWaypoint, then ShowDialog. A button of the panel closes the dialog (Cancel gives
''' DialogResult.Cancel, Load/Unload give OK) after ButtonClicked has been raised with it;
''' SelectedAirway and SelectedToWaypoint hold the choice.
''' </summary>
Public Class frmAirwaySelect

    Public Event ButtonClicked(ByVal sender As Button, ByVal e As EventArgs)

    Public Property Action As String
        Get
            Return ucAirwaySelect1.Action
        End Get
        Set(value As String)
            ucAirwaySelect1.Action = value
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

    Private Sub frmAirwaySelect_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The panel hides itself after each button; it is shown again for the next use.
        ucAirwaySelect1.Visible = True
    End Sub
End Class
