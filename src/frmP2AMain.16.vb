' Joins the start-up and the Direct button to members of frmP2AMain.8.vb (the map pane, the
' connect-time binding, the direct-to dialog). That file stays out of the build while it reads
' hidden constants, and this one stays out with it; the partial methods ShowMapPanel and
' PerformSimConnectPartial (frmP2AMain.14.vb) are then left empty.
Partial Public Class frmP2AMain
    Inherits System.Windows.Forms.Form

    Private Sub ShowMapPanel()
        frmP2AMainBetter_GlobalMapDisplaysRefresh(1)
    End Sub

    Private Sub PerformSimConnectPartial()
        PerformSimConnect()
    End Sub

    ''' <summary>Direct: the direct-to dialog (a second click hides it).</summary>
    Private Sub btnDirect_Click(sender As Object, e As EventArgs) Handles btnDirect.Click
        ShowDirecToDialog()
    End Sub

End Class
